' Extension methods for three jobs: walking the fields or properties of an object's compile-time
' type and handing each one to a callback; placing a Windows Forms control in the middle of its
' parent's client area or of its screen's working area; and producing fade-in or fade-out frame
' sequences from a bitmap. Every fade overload follows the same path. It copies the source bitmap,
' clamps the step to 1..100, builds a loop lambda, starts it with Task.Run and returns before any
' frame exists. The loop then repeats 改变透明度, the caller's callback and CloneBitmap on a
' thread-pool thread, so callbacks that touch controls run off the UI thread.
Imports System.Web.HttpUtility
Imports System.Web.Script.Serialization
Imports System.Runtime.InteropServices.Marshal
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography
Imports System.Threading
Namespace ZENRILIN.神扩展
Partial Public Module 神扩展
#Region "字段与属性扩展"
    ''' <summary>
    ''' 遍历所有字段
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="遍历对象"></param>
    ''' <param name="遍历过程"></param>
    <System.Runtime.CompilerServices.Extension>
    Sub 遍历所有字段(Of T As Class)(ByVal 遍历对象 As T, ByVal 遍历过程 As Action(Of System.Reflection.FieldInfo))
        ' The member list comes from GetType(T), the type of the caller's expression at compile
        ' time, and not from the runtime type of 遍历对象, which is never read. A derived instance
        ' passed through a base-typed variable therefore yields the base type's fields. These
        ' flags return public and non-public instance fields. Static fields are left out because
        ' BindingFlags.Static is absent. Every field is visited, since the Action form cannot stop
        ' early.
        Dim qfs = GetType(T).GetFields(System.Reflection.BindingFlags.NonPublic Or BindingFlags.Instance Or Reflection.BindingFlags.Public)
        For Each qf In qfs
            遍历过程.Invoke(qf)
        Next
    End Sub
    ''' <summary>
    ''' 遍历公共属性
    ''' </summary>
    ''' <typeparam name="T">想要遍历到的对象</typeparam>
    ''' <param name="遍历对象"></param>
    ''' <param name="遍历过程"></param>
    <System.Runtime.CompilerServices.Extension> Sub 遍历属性(Of T As Class)(ByVal 遍历对象 As T, ByVal 遍历过程 As Action(Of System.Reflection.PropertyInfo))
        ' GetProperties() without flags returns only public properties of T, both instance and
        ' static. Non-public ones are skipped, unlike in 遍历所有属性. As with the field walkers, 遍历对象
        ' only fixes T and is not inspected.
        For Each qp In GetType(T).GetProperties()
            遍历过程.Invoke(qp)
        Next
    End Sub
    ''' <summary>
    ''' 遍历所有属性
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="遍历对象"></param>
    ''' <param name="遍历过程"></param>
    <System.Runtime.CompilerServices.Extension>
    Sub 遍历所有属性(Of T As Class)(ByVal 遍历对象 As T, ByVal 遍历过程 As Action(Of System.Reflection.PropertyInfo))
        ' Uses the same flag set as 遍历所有字段: public and non-public instance properties, with no
        ' static ones.
        Dim qps = GetType(T).GetProperties(System.Reflection.BindingFlags.NonPublic Or BindingFlags.Instance Or Reflection.BindingFlags.Public)
        For Each qp In qps
            遍历过程.Invoke(qp)
        Next
    End Sub

    ''' <summary>
    ''' 遍历字段
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="遍历对象"></param>
    ''' <param name="遍历过程">返回True可以中断遍历</param>
    <System.Runtime.CompilerServices.Extension>
    Sub 遍历字段(Of T As Class)(ByVal 遍历对象 As T, ByVal 遍历过程 As Func(Of System.Reflection.FieldInfo, Boolean))
        ' Parameterless GetFields() gives public fields only, both instance and static, so private
        ' fields never reach the callback.
        Dim qfs = GetType(T).GetFields()
        For Each qf In qfs
            ' Returning True from the callback ends the walk at once. For fields A, B and C, a
            ' True result at B means C is never offered. The Sub returns nothing, so the caller
            ' can tell that the walk stopped only through its own state.
            If 遍历过程.Invoke(qf) Then
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' 遍历所有字段
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="遍历对象"></param>
    ''' <param name="遍历过程">返回True可以中断遍历</param>
    <System.Runtime.CompilerServices.Extension>
    Sub 遍历所有字段(Of T As Class)(ByVal 遍历对象 As T, ByVal 遍历过程 As Func(Of System.Reflection.FieldInfo, Boolean))
        ' Offers the same members as the Action overload of 遍历所有字段, with the early stop of 遍历字段.
        Dim qfs = GetType(T).GetFields(System.Reflection.BindingFlags.NonPublic Or BindingFlags.Instance Or Reflection.BindingFlags.Public)
        For Each qf In qfs
            If 遍历过程.Invoke(qf) Then
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' 遍历属性
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="遍历对象"></param>
    ''' <param name="遍历过程">返回True可以中断遍历</param>
    <System.Runtime.CompilerServices.Extension>
    Sub 遍历属性(Of T As Class)(ByVal 遍历对象 As T, ByVal 遍历过程 As Func(Of System.Reflection.PropertyInfo, Boolean))
        ' Walks public instance and static properties in the order GetProperties returns them; a
        ' True result stops the walk before the next property.
        For Each qp In GetType(T).GetProperties()
            If 遍历过程.Invoke(qp) Then
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' 遍历所有属性
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="遍历对象"></param>
    ''' <param name="遍历过程">返回True可以中断遍历</param>
    <System.Runtime.CompilerServices.Extension>
    Sub 遍历所有属性(Of T As Class)(ByVal 遍历对象 As T, ByVal 遍历过程 As Func(Of System.Reflection.PropertyInfo, Boolean))
        ' Walks public and non-public instance properties; a True result from the callback ends
        ' the loop before the remaining properties.
        Dim qps = GetType(T).GetProperties(System.Reflection.BindingFlags.NonPublic Or BindingFlags.Instance Or Reflection.BindingFlags.Public)
        For Each qp In qps
            If 遍历过程.Invoke(qp) Then
                Exit For
            End If
        Next
    End Sub

#End Region
#Region "2D图形"
    ''' <summary>
    ''' 水平(横向)居中
    ''' </summary>
    ''' <param name="Ct"></param>
    <System.Runtime.CompilerServices.Extension()>
    Sub 水平居中(Ct As Control)
        ' A Nothing control is ignored without raising an exception, and the same holds for 垂直居中
        ' and 居中.
        If Ct Is Nothing Then Exit Sub
        If Ct.Parent IsNot Nothing Then
            ' ClientRectangle starts at 0,0 in the parent's own coordinates, so half the free
            ' width is already the Left value and no offset is added.
            Dim 居中Rect = Ct.Parent.ClientRectangle
            ' CInt rounds halves to even. A parent width of 301 and a control width of 100 give
            ' 201 / 2 = 100.5, which becomes 100; a parent width of 303 gives 101.5, which becomes
            ' 102. A control wider than its parent gets a negative Left: widths 100 and 300 give
            ' -100.
            Ct.Left = CInt((居中Rect.Width - Ct.Width) / 2) '得到新的坐标
        Else
            ' Without a parent, the screen is the one Screen.FromControl picks. The working
            ' area's offset is added so the control stays on that screen.
            Dim 屏幕Rect = Screen.FromControl(Ct).WorkingArea
            ' Worked case: a working area with Left 1920 and width 1920, and a control 400 wide,
            ' give 1920 + 760 = 2680.
            Ct.Left = 屏幕Rect.Left + CInt((屏幕Rect.Width - Ct.Width) / 2)
        End If
    End Sub
    ''' <summary>
    ''' 垂直(竖向)居中
    ''' </summary>
    ''' <param name="Ct"></param>
    <System.Runtime.CompilerServices.Extension()>
    Sub 垂直居中(Ct As Control)
        If Ct Is Nothing Then Exit Sub
        If Ct.Parent IsNot Nothing Then
            Dim 居中Rect = Ct.Parent.ClientRectangle
            ' Only Top changes and Left keeps its value. A client height of 200 and a control
            ' height of 50 give 75.
            Ct.Top = CInt((居中Rect.Height - Ct.Height) / 2)
        Else
            Dim 屏幕Rect = Screen.FromControl(Ct).WorkingArea
            ' The working area's Top is added for the same reason as the Left offset in 水平居中. A
            ' working area with Top 40 and height 1040, and a control 240 high, give 40 + 400 =
            ' 440.
            Ct.Top = 屏幕Rect.Top + CInt((屏幕Rect.Height - Ct.Height) / 2)
        End If
    End Sub

    ''' <summary>
    ''' 横向居中布局
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Sub 居中(Ct As Control)
        If Ct Is Nothing Then Exit Sub
        If Ct.Parent IsNot Nothing Then
            Dim 居中Rect = Ct.Parent.ClientRectangle
            ' Both coordinates are set in one Location assignment, with the same
            ' half-of-free-space rounding on each axis as the single-axis methods.
            Ct.Location = New Point(CInt((居中Rect.Width - Ct.Width) / 2), CInt((居中Rect.Height - Ct.Height) / 2))
        Else
            Dim 屏幕Rect = Screen.FromControl(Ct).WorkingArea
            ' Both working-area offsets are added, so on a secondary screen the control lands in
            ' that screen's centre and not in the primary screen's.
            Ct.Location = New Point(屏幕Rect.Left + CInt((屏幕Rect.Width - Ct.Width) / 2), 屏幕Rect.Top + CInt((屏幕Rect.Height - Ct.Height) / 2))
        End If
    End Sub

    ''' <summary>
    ''' Starts the fade on a background task and returns at once. Frames reach 回调 on a thread-pool
    ''' thread, and the loop waits for each callback to return before it builds the next frame.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Sub 淡入动画(Bmp As Bitmap, 动画间隔时间 As Single, 委托控件 As Control, 中断条件 As Func(Of Boolean), 回调 As Action(Of Bitmap), Optional 步进速度 As Integer = 1)
        Try
            '复制一个新的位图,这里不影响外部的位图
            Dim 渲染位图 = New Bitmap(Bmp)
            ' Clamping keeps the loop finite: a step of 0 or less would never reach 255. Capping
            ' at 100 still leaves at least 3 frames.
            If 步进速度 < 1 Then 步进速度 = 1
            If 步进速度 > 100 Then 步进速度 = 100
            Dim 渐变 As Action = Sub()
                                   Dim 透明度 As Integer = 0
                                   ' Alpha is raised before it is used, so the first frame already
                                   ' carries 步进速度 and never 0. The loop ends once the value
                                   ' reaches 255. With the default step of 1 there are 255 frames,
                                   ' 1 through 255; with a step of 5 there are 51 frames, 5, 10 …
                                   ' 255.
                                   While 透明度 < 255
                                       透明度 = 透明度 + 步进速度
                                       渲染位图 = 渲染位图.改变透明度(透明度) '渲染位图的pf格式就存储在绘图源这里
                                       回调.Invoke(渲染位图)
                                       渲染位图 = CloneBitmap(渲染位图, 渲染位图.PixelFormat) '重新复制没有透明度信息的图像覆盖
                                       ' The check comes after the frame has been delivered, so at
                                       ' least one frame reaches 回调 even when the condition is
                                       ' already True. Exit Sub leaves the lambda and ends the
                                       ' task without the final sleep and GC.Collect below.
                                       If 中断条件.Invoke Then Exit Sub
                                       ' Thread.Sleep takes whole milliseconds, so the Single
                                       ' interval is converted to an Integer first; 16.6 becomes
                                       ' 17. The total time is about frames times interval: 255
                                       ' frames at 10 ms take roughly 2.5 s plus the time spent in
                                       ' the callbacks.
                                       Thread.Sleep(动画间隔时间)
                                   End While
                                   ' This is reached only when the loop finishes without
                                   ' interruption. The task drops its last reference to the final
                                   ' frame before forcing a collection.
                                   Thread.Sleep(1)
                                   渲染位图 = Nothing
                                   GC.Collect()
                               End Sub
            ' The Task is neither kept nor awaited, so callers cannot wait for the end. An
            ' exception inside the lambda ends the task without reaching the Catch below, which
            ' covers only the copy and the start.
            Task.Run(渐变)
        Catch ex As Exception
            ' A failure while copying Bmp or starting the task goes to OutExceptionInf and the
            ' method returns quietly, with no frame produced.
            OutExceptionInf(ex)
            GC.Collect()
        End Try

    End Sub


    ''' <param name="Bmp"></param>
    ''' <param name="动画间隔时间"></param>
    ''' <param name="中断条件"></param>
    ''' <param name="回调"></param>
    ''' <param name="步进速度">要加上 256/255 透明度 步进的数值</param>
    <Runtime.CompilerServices.Extension()>
    Public Sub 淡入动画(Bmp As Bitmap, 动画间隔时间 As Single, 中断条件 As Func(Of Boolean), 回调 As Action(Of Bitmap), Optional 步进速度 As Integer = 1)
        ' Behaves like the first overload without the 委托控件 parameter: one frame every 动画间隔时间 ms
        ' until 中断条件 returns True or the alpha reaches 255.
        Try
            '复制一个新的位图,这里不影响外部的位图。
            Dim 渲染位图 = New Bitmap(Bmp)

            If 步进速度 < 1 Then 步进速度 = 1
            If 步进速度 > 100 Then 步进速度 = 100
            Dim 渐变 As Action = Sub()
                                   Dim 透明度 As Integer = 0
                                   While 透明度 < 255
                                       透明度 = 透明度 + 步进速度
                                       渲染位图 = 渲染位图.改变透明度(透明度)
                                       回调.Invoke(渲染位图)
                                       渲染位图 = CloneBitmap(渲染位图, 渲染位图.PixelFormat)
                                       If 中断条件.Invoke Then Exit Sub
                                       Thread.Sleep(动画间隔时间)
                                   End While
                                   Thread.Sleep(1)
                                   渲染位图 = Nothing
                                   GC.Collect()
                               End Sub
            Task.Run(渐变)
        Catch ex As Exception
            OutExceptionInf(ex)
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' 淡入动画 异步回调
    ''' </summary>
    ''' <param name="Bmp"></param>
    ''' <param name="动画间隔时间"></param>
    ''' <param name="回调"></param>
    <Runtime.CompilerServices.Extension()>
    Public Sub 淡入动画(Bmp As Bitmap, 动画间隔时间 As Single, 回调 As Action(Of Bitmap), Optional 步进速度 As Integer = 1)
        ' Has an interval but no stop condition, so once started the loop always runs every step
        ' to the end and cannot be cancelled from outside.
        Try

            '复制一个新的位图,这里不影响外部的位图
            Dim 渲染位图 = New Bitmap(Bmp)

            If 步进速度 < 1 Then 步进速度 = 1
            If 步进速度 > 100 Then 步进速度 = 100

            Dim 渐变 As Action = Sub()
                                   ' 透明度 is a Single here, so 改变透明度 receives a Single. Because the
                                   ' step is an Integer, the values reached are the same whole
                                   ' numbers as in the Integer overloads.
                                   Dim 透明度 As Single = 0
                                   While 透明度 < 255
                                       透明度 = 透明度 + 步进速度
                                       渲染位图 = 渲染位图.改变透明度(透明度) '渲染位图的pf格式就存储在绘图源这里
                                       回调.Invoke(渲染位图)
                                       渲染位图 = CloneBitmap(渲染位图, 渲染位图.PixelFormat) '重新复制没有透明度信息的图像覆盖
                                       Thread.Sleep(动画间隔时间)
                                   End While
                                   Thread.Sleep(1)
                                   渲染位图 = Nothing
                                   GC.Collect()
                               End Sub
            Task.Run(渐变)
        Catch ex As Exception
            OutExceptionInf(ex)
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' 淡入动画 异步回调
    ''' </summary>
    ''' <param name="Bmp"></param>
    ''' <param name="回调"></param>
    <Runtime.CompilerServices.Extension()>
    Public Sub 淡入动画(Bmp As Bitmap, 回调 As Action(Of Bitmap), Optional 步进速度 As Integer = 1)
        ' Has neither interval nor stop condition. Frames are produced back to back, and the
        ' lambda ends without the final sleep and GC.Collect of the timed overloads.
        Try

            '复制一个新的位图,这里不影响外部的位图
            Dim 渲染位图 = New Bitmap(Bmp)

            If 步进速度 < 1 Then 步进速度 = 1
            If 步进速度 > 100 Then 步进速度 = 100

            Dim 渐变 As Action = Sub()
                                   Dim 透明度 As Single = 0
                                   ' With no sleep between frames, the pace depends only on how
                                   ' long 改变透明度, 回调 and CloneBitmap take per step.
                                   While 透明度 < 255
                                       透明度 = 透明度 + 步进速度
                                       渲染位图 = 渲染位图.改变透明度(透明度) '渲染位图的pf格式就存储在绘图源这里
                                       回调.Invoke(渲染位图)
                                       渲染位图 = CloneBitmap(渲染位图, 渲染位图.PixelFormat) '重新复制没有透明度信息的图像覆盖
                                   End While
                               End Sub
            Task.Run(渐变)
        Catch ex As Exception
            OutExceptionInf(ex)
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' 淡出动画 异步回调
    ''' </summary>
    ''' <param name="Bmp"></param>
    ''' <param name="动画间隔时间"></param>
    ''' <param name="回调"></param>
    <Runtime.CompilerServices.Extension()>
    Public Sub 淡出动画(Bmp As Bitmap, 动画间隔时间 As Single, 委托控件 As Control, 中断条件 As Func(Of Boolean), 回调 As Action(Of Bitmap), Optional 步进速度 As Integer = 1)
        ' The fade-out counterpart of the first overload: the counter still rises from 0, but the
        ' alpha passed on is 255 minus it.
        Try

            '复制一个新的位图,这里不影响外部的位图
            Dim 渲染位图 = New Bitmap(Bmp)

            If 步进速度 < 1 Then 步进速度 = 1
            If 步进速度 > 100 Then 步进速度 = 100
            Dim 渐变 As Action = Sub()
                                   Dim 透明度 As Integer = 0
                                   While 透明度 < 255
                                       透明度 = 透明度 + 步进速度
                                       渲染位图 = 渲染位图.改变透明度(255 - 透明度)
                                       回调.Invoke(渲染位图)
                                       渲染位图 = CloneBitmap(渲染位图, 渲染位图.PixelFormat)
                                       If 中断条件.Invoke Then Exit Sub
                                       Thread.Sleep(动画间隔时间)
                                   End While
                                   Thread.Sleep(1)
                                   渲染位图 = Nothing
                                   GC.Collect()
                               End Sub
            Task.Run(渐变)
        Catch ex As Exception
            OutExceptionInf(ex)
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' 淡出时清空背景执行回调动作
    ''' </summary>
    ''' <param name="Bmp"></param>
    ''' <param name="动画间隔时间"></param>
    ''' <param name="中断条件"></param>
    ''' <param name="回调"></param>
    <Runtime.CompilerServices.Extension()>
    Public Sub 淡出动画(Bmp As Bitmap, 动画间隔时间 As Single, 中断条件 As Func(Of Boolean), 回调 As Action(Of Bitmap), Optional 步进速度 As Integer = 1)
        ' Matches the previous fade-out without 委托控件: frames are timed by 动画间隔时间 and stopped by
        ' 中断条件.
        Try

            '复制一个新的位图,这里不影响外部的位图
            Dim 渲染位图 = New Bitmap(Bmp)

            If 步进速度 < 1 Then 步进速度 = 1
            If 步进速度 > 100 Then 步进速度 = 100
            Dim 渐变 As Action = Sub()
                                   Dim 透明度 As Integer = 0
                                   While 透明度 < 255
                                       透明度 = 透明度 + 步进速度
                                       渲染位图 = 渲染位图.改变透明度(255 - 透明度)
                                       回调.Invoke(渲染位图)
                                       渲染位图 = CloneBitmap(渲染位图, 渲染位图.PixelFormat)
                                       ' As in the fade-ins, the condition is tested only after a
                                       ' frame has been handed to 回调, so a stop takes effect
                                       ' between frames.
                                       If 中断条件.Invoke Then Exit Sub
                                       Thread.Sleep(动画间隔时间)
                                   End While
                                   Thread.Sleep(1)
                                   渲染位图 = Nothing
                                   GC.Collect()
                               End Sub
            Task.Run(渐变)
        Catch ex As Exception
            OutExceptionInf(ex)
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' 淡出动画 异步回调
    ''' </summary>
    ''' <param name="Bmp"></param>
    ''' <param name="动画间隔时间"></param>
    ''' <param name="回调"></param>
    <Runtime.CompilerServices.Extension()>
    Public Sub 淡出动画(Bmp As Bitmap, 动画间隔时间 As Single, 回调 As Action(Of Bitmap), Optional 步进速度 As Integer = 1)
        ' A timed fade-out with no stop condition; it always runs down to alpha 0.
        Try

            '复制一个新的位图,这里不影响外部的位图
            Dim 渲染位图 = New Bitmap(Bmp)

            If 步进速度 < 1 Then 步进速度 = 1
            If 步进速度 > 100 Then 步进速度 = 100

            Dim 渐变 As Action = Sub()
                                   ' A Single counter, so 255 - 透明度 is also a Single when it is
                                   ' passed to 改变透明度.
                                   Dim 透明度 As Single = 0
                                   While 透明度 < 255
                                       透明度 = 透明度 + 步进速度
                                       渲染位图 = 渲染位图.改变透明度(255 - 透明度) '渲染位图的pf格式就存储在绘图源这里
                                       回调.Invoke(渲染位图)
                                       渲染位图 = CloneBitmap(渲染位图, 渲染位图.PixelFormat) '重新复制没有透明度信息的图像覆盖
                                       Thread.Sleep(动画间隔时间)
                                   End While
                                   Thread.Sleep(1)
                                   渲染位图 = Nothing
                                   GC.Collect()
                               End Sub
            Task.Run(渐变)
        Catch ex As Exception
            OutExceptionInf(ex)
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' 淡出动画 异步回调
    ''' </summary>
    ''' <param name="Bmp"></param>
    ''' <param name="回调"></param>
    <Runtime.CompilerServices.Extension()>
    Public Sub 淡出动画(Bmp As Bitmap, 回调 As Action(Of Bitmap), Optional 步进速度 As Integer = 1)
        ' An untimed fade-out; frames follow each other without a pause, and nothing is cleared or
        ' collected afterwards.
        Try

            '复制一个新的位图,这里不影响外部的位图
            Dim 渲染位图 = New Bitmap(Bmp)

            If 步进速度 < 1 Then 步进速度 = 1
            If 步进速度 > 100 Then 步进速度 = 100

            Dim 渐变 As Action = Sub()
                                   Dim 透明度 As Single = 0
                                   While 透明度 < 255
                                       透明度 = 透明度 + 步进速度
                                       渲染位图 = 渲染位图.改变透明度(255 - 透明度) '渲染位图的pf格式就存储在绘图源这里
                                       回调.Invoke(渲染位图)
                                       渲染位图 = CloneBitmap(渲染位图, 渲染位图.PixelFormat) '重新复制没有透明度信息的图像覆盖
                                   End While
                               End Sub
            Task.Run(渐变)
        Catch ex As Exception
            OutExceptionInf(ex)
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' 淡入动画 异步回调
    ''' </summary>
    ''' <param name="Bmp"></param>
    ''' <param name="回调"></param>
    <Runtime.CompilerServices.Extension()>
    Public Sub 淡入动画(Bmp As Bitmap, 委托控件 As Control, 回调 As Action(Of Bitmap), Optional 步进速度 As Integer = 1)
        ' Runs the same loop as the untimed 淡入动画 overload above: frames come back to back with no
        ' stop condition.
        Try

            '复制一个新的位图,这里不影响外部的位图
            Dim 渲染位图 = New Bitmap(Bmp)

            If 步进速度 < 1 Then 步进速度 = 1
            If 步进速度 > 100 Then 步进速度 = 100

            Dim 渐变 As Action = Sub()
                                   Dim 透明度 As Single = 0
                                   While 透明度 < 255
                                       透明度 = 透明度 + 步进速度
                                       渲染位图 = 渲染位图.改变透明度(透明度) '渲染位图的pf格式就存储在绘图源这里
                                       回调.Invoke(渲染位图)
                                       渲染位图 = CloneBitmap(渲染位图, 渲染位图.PixelFormat) '重新复制没有透明度信息的图像覆盖
                                   End While
                               End Sub
            Task.Run(渐变)
        Catch ex As Exception
            OutExceptionInf(ex)
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' 淡出动画 异步回调
    ''' </summary>
    ''' <param name="Bmp"></param>
    ''' <param name="回调"></param>
    <Runtime.CompilerServices.Extension()>
    Public Sub 淡出动画(Bmp As Bitmap, 委托控件 As Control, 回调 As Action(Of Bitmap), Optional 步进速度 As Integer = 1)
        ' Runs the same loop as the untimed 淡出动画 overload: the alpha falls to 0 with no pause and
        ' no stop condition.
        Try

            '复制一个新的位图,这里不影响外部的位图
            Dim 渲染位图 = New Bitmap(Bmp)

            If 步进速度 < 1 Then 步进速度 = 1
            If 步进速度 > 100 Then 步进速度 = 100

            Dim 渐变 As Action = Sub()
                                   Dim 透明度 As Single = 0
                                   While 透明度 < 255
                                       透明度 = 透明度 + 步进速度
                                       渲染位图 = 渲染位图.改变透明度(255 - 透明度) '渲染位图的pf格式就存储在绘图源这里
                                       回调.Invoke(渲染位图)
                                       渲染位图 = CloneBitmap(渲染位图, 渲染位图.PixelFormat) '重新复制没有透明度信息的图像覆盖
                                   End While
                               End Sub
            Task.Run(渐变)
        Catch ex As Exception
            OutExceptionInf(ex)
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' 淡入动画 异步回调
    ''' </summary>
    ''' <param name="Bmp"></param>
    ''' <param name="动画间隔时间"></param>
    ''' <param name="委托控件"></param>
    ''' <param name="回调"></param>
    <Runtime.CompilerServices.Extension()>
    Public Sub 淡入动画(Bmp As Bitmap, 动画间隔时间 As Single, 委托控件 As Control, 回调 As Action(Of Bitmap), Optional 步进速度 As Integer = 1)
        ' A timed fade-in with no stop condition. It delivers all frames, then sleeps 1 ms, clears
        ' the local and forces a collection.
        Try

            '复制一个新的位图,这里不影响外部的位图
            Dim 渲染位图 = New Bitmap(Bmp)

            If 步进速度 < 1 Then 步进速度 = 1
            If 步进速度 > 100 Then 步进速度 = 100

            Dim 渐变 As Action = Sub()
                                   Dim 透明度 As Single = 0
                                   While 透明度 < 255
                                       透明度 = 透明度 + 步进速度
                                       渲染位图 = 渲染位图.改变透明度(透明度)
                                       回调.Invoke(渲染位图)
                                       渲染位图 = CloneBitmap(渲染位图, 渲染位图.PixelFormat)
                                       Thread.Sleep(动画间隔时间)
                                   End While
                                   Thread.Sleep(1)
                                   渲染位图 = Nothing
                                   GC.Collect()
                               End Sub
            Task.Run(渐变)
        Catch ex As Exception
            OutExceptionInf(ex)
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' 淡出动画 异步回调
    ''' </summary>
    ''' <param name="Bmp"></param>
    ''' <param name="动画间隔时间"></param>
    ''' <param name="委托控件"></param>
    ''' <param name="回调"></param>
    <Runtime.CompilerServices.Extension()>
    Public Sub 淡出动画(Bmp As Bitmap, 动画间隔时间 As Single, 委托控件 As Control, 回调 As Action(Of Bitmap), Optional 步进速度 As Integer = 1)
        ' A timed fade-out counterpart. The alpha runs down from 255 minus 步进速度 to 0, one frame
        ' every 动画间隔时间 ms.
        Try

            '复制一个新的位图,这里不影响外部的位图
            Dim 渲染位图 = New Bitmap(Bmp)

            If 步进速度 < 1 Then 步进速度 = 1
            If 步进速度 > 100 Then 步进速度 = 100

            Dim 渐变 As Action = Sub()
                                   Dim 透明度 As Single = 0
                                   While 透明度 < 255
                                       透明度 = 透明度 + 步进速度
                                       渲染位图 = 渲染位图.改变透明度(255 - 透明度)
                                       回调.Invoke(渲染位图)
                                       渲染位图 = CloneBitmap(渲染位图, 渲染位图.PixelFormat)
                                       Thread.Sleep(动画间隔时间)
                                   End While
                                   Thread.Sleep(1)
                                   渲染位图 = Nothing
                                   GC.Collect()
                               End Sub
            ' As in every overload, the method returns before the first frame. A caller that must
            ' act when the fade ends has to track it in the callback, for example by counting
            ' calls: a step of 5 gives 51.
            Task.Run(渐变)
        Catch ex As Exception
            OutExceptionInf(ex)
            GC.Collect()
        End Try
    End Sub
#End Region

End Module
End Namespace
