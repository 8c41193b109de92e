' Collects helper routines for image fade-in and fade-out animation, colour gradient lookup, file
' listing, resource enumeration, DataTable and DataRow reads with a DBNull fallback, text cutting
' and joining, object reset and splitting a collection into segments. Each animation overload
' fills a state object with whichever of interval, control, stop predicate and per-frame callback
' it takes. It then gives a runner that state plus the image produced by ImageCopier or
' BitmapCopier for the source, sets a step width clamped to 1..100 (except in the Bitmap overload
' without a predicate), and hands the runner's entry method to ThreadPoolRunner.TaskRun. Several
' other routines only forward their arguments to a shared delegate such as FileLister.GetFiles and
' return its result.
Imports System.Drawing
Imports System.Resources
Imports System.Windows.Forms

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展
#Region "动画"

#Region "淡入"

#Region "Image"

    ''' <summary>
    ''' 淡入(类似微信图片解密后的过程)
    ''' </summary>
    ''' <param name="Bmp">图片</param>
    ''' <param name="动画间隔时间">动画的间隔时间(单位:秒)</param>
    ''' <param name="委托控件">用来执行 invoke 的控件</param>
    ''' <param name="中断条件">中断条件</param>
    ''' <param name="回调">动画中每一步的回调函数</param>
    ''' <param name="步进速度">在动画间隔时间进行时，每一步添加的不透明区域宽度</param>
    Public Sub 淡入动画(Bmp As Image, 动画间隔时间 As Single, 委托控件 As Control, 中断条件 As Func(Of Boolean), 回调 As Action(Of Image), Optional 步进速度 As Int32 = 1)
        ' The state carries everything the runner needs besides the image: the interval, the
        ' control used for invoke, the stop predicate and the per-frame callback. It is filled
        ' before the Try, so only the copy, clamp and launch below are guarded.
        Dim 状态 As New FadeInImageControlTimedState
        状态.Progress = 动画间隔时间
        状态.Host = 委托控件
        状态.Completed = 中断条件
        状态.FrameReady = 回调
        ' Any exception raised while preparing the image, clamping or starting the runner is
        ' caught and discarded, so the caller gets no error and simply receives no frames.
        Try
            ' The runner is fully configured with state, image and clamped width before StartFade
            ' is handed to ThreadPoolRunner.TaskRun; nothing is assigned to it after launch.
            Dim 动画 As New FadeAnimator
            动画.State = 状态
            动画.SourceImage = ImageCopier.NewBitmap.Invoke(Bmp)
            动画.Duration = 步进速度
            ' The width is clamped into 1..100 before launch: 0 or -5 becomes 1, 250 becomes 100,
            ' and the default 1 passes unchanged.
            If 动画.Duration < 1 Then
                动画.Duration = 1
            End If
            If 动画.Duration > 100 Then
                动画.Duration = 100
            End If

            '进行动画
            ThreadPoolRunner.TaskRun.Invoke(New Action(AddressOf 动画.StartFade))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 淡入(类似微信图片解密后的过程)
    ''' </summary>
    ''' <param name="Bmp">图片</param>
    ''' <param name="动画间隔时间">动画的间隔时间(单位:秒)</param>
    ''' <param name="中断条件">中断条件</param>
    ''' <param name="回调">动画中每一步的回调函数</param>
    ''' <param name="步进速度">在动画间隔时间进行时，每一步添加的不透明区域宽度</param>
    Public Sub 淡入动画(Bmp As Bitmap, 动画间隔时间 As Single, 中断条件 As Func(Of Boolean), 回调 As Action(Of Image), Optional 步进速度 As Int32 = 1)
        ' No Control is stored here, so the state holds only the interval, the stop predicate and
        ' the callback; the source must be a Bitmap and is prepared through BitmapCopier rather
        ' than ImageCopier.
        Dim 状态 As New FadeInBitmapTimedState
        状态.Progress = 动画间隔时间
        状态.Completed = 中断条件
        状态.FrameReady = 回调
        Try
            Dim 动画 As New FadeInBitmapTimedRunner
            动画.State = 状态
            动画.SourceImage = BitmapCopier.NewBitmap.Invoke(Bmp)
            动画.StartValue = 步进速度
            ' The same 1..100 clamp, applied to this runner's StartValue.
            If 动画.StartValue < 1 Then
                动画.StartValue = 1
            End If
            If 动画.StartValue > 100 Then
                动画.StartValue = 100
            End If

            '进行动画
            ThreadPoolRunner.TaskRun.Invoke(New Action(AddressOf 动画.Run))
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' 淡入(类似微信图片解密后的过程)
    ''' </summary>
    ''' <param name="Bmp">图片</param>
    ''' <param name="动画间隔时间">动画的间隔时间(单位:秒)</param>
    ''' <param name="回调">动画中每一步的回调函数</param>
    ''' <param name="步进速度">在动画间隔时间进行时，每一步添加的不透明区域宽度</param>
    Public Sub 淡入动画(Bmp As Bitmap, 动画间隔时间 As Single, 回调 As Action(Of Image), Optional 步进速度 As Int32 = 1)
        ' This overload has neither a stop predicate nor a control: the interval goes into Scale
        ' and only the callback is stored beside it.
        Dim 状态 As New FadeInBitmapIntervalState
        状态.Scale = 动画间隔时间
        状态.FrameReady = 回调
        Try
            Dim 动画 As New FadeInBitmapIntervalRunner
            动画.State = 状态
            动画.SourceImage = BitmapCopier.NewBitmap.Invoke(Bmp)

            '进行动画
            ThreadPoolRunner.TaskRun.Invoke(New Action(AddressOf 动画.Run))
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' 淡入(类似微信图片解密后的过程)
    ''' </summary>
    ''' <param name="Bmp">图片</param>
    ''' <param name="回调">动画中每一步的回调函数</param>
    ''' <param name="步进速度">在动画间隔时间进行时，每一步添加的不透明区域宽度</param>
    Public Sub 淡入动画(Bmp As Image, 回调 As Action(Of Image), Optional 步进速度 As Int32 = 1)
        ' With no interval, control or stop predicate, the state holds only the callback that
        ' receives each frame.
        Dim 状态 As New FadeInImageCallbackState
        状态.OnImageReady = 回调
        Try
            Dim 动画 As New FadeInImageCallbackRunner
            动画.State = 状态
            动画.SourceImage = ImageCopier.NewBitmap.Invoke(Bmp)
            动画.Duration = 步进速度
            If 动画.Duration < 1 Then
                动画.Duration = 1
            End If
            If 动画.Duration > 100 Then
                动画.Duration = 100
            End If

            '进行动画
            ThreadPoolRunner.TaskRun.Invoke(New Action(AddressOf 动画.Run))
        Catch ex As Exception
        End Try
    End Sub
#End Region

#End Region

#Region "淡出"

    ''' <summary>
    ''' 淡出
    ''' </summary>
    ''' <param name="Bmp">图片</param>
    ''' <param name="动画间隔时间">动画的间隔时间(单位:秒)</param>
    ''' <param name="委托控件">用来执行 invoke 的控件</param>
    ''' <param name="中断条件">中断条件</param>
    ''' <param name="回调">动画中每一步的回调函数</param>
    ''' <param name="步进速度">在动画间隔时间进行时，每一步添加的不透明区域宽度</param>
    Public Sub 淡出动画(Bmp As Image, 动画间隔时间 As Single, 委托控件 As Control, 中断条件 As Func(Of Boolean), 回调 As Action(Of Image), Optional 步进速度 As Int32 = 1)
        ' The fade-out group stores the predicate in Continuation and the callback in ImageReady;
        ' its runner takes the state as Context and starts from ProcessLoop.
        Dim 状态 As New FadeOutImageControlTimedState
        状态.Progress = 动画间隔时间
        状态.Host = 委托控件
        状态.Continuation = 中断条件
        状态.ImageReady = 回调
        Try
            Dim 动画 As New FadeOutImageControlTimedRunner
            动画.Context = 状态
            动画.SourceImage = ImageCopier.NewBitmap.Invoke(Bmp)
            动画.Steps = 步进速度
            ' Steps gets the same bounds, so -3 starts as 1 and 500 as 100.
            If 动画.Steps < 1 Then
                动画.Steps = 1
            End If
            If 动画.Steps > 100 Then
                动画.Steps = 100
            End If

            '进行动画
            ThreadPoolRunner.TaskRun.Invoke(New Action(AddressOf 动画.ProcessLoop))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 淡出
    ''' </summary>
    ''' <param name="Bmp">图片</param>
    ''' <param name="动画间隔时间">动画的间隔时间(单位:秒)</param>
    ''' <param name="中断条件">中断条件</param>
    ''' <param name="回调">动画中每一步的回调函数</param>
    ''' <param name="步进速度">在动画间隔时间进行时，每一步添加的不透明区域宽度</param>
    Public Sub 淡出动画(Bmp As Image, 动画间隔时间 As Single, 中断条件 As Func(Of Boolean), 回调 As Action(Of Image), Optional 步进速度 As Int32 = 1)
        ' Timed fade-out without a control: only interval, predicate and callback are recorded,
        ' and the image goes into Source.
        Dim 状态 As New FadeOutImageTimedState
        状态.Progress = 动画间隔时间
        状态.Continuation = 中断条件
        状态.ImageReady = 回调
        Try
            Dim 动画 As New FadeOutImageTimedRunner
            动画.Context = 状态
            动画.Source = ImageCopier.NewBitmap.Invoke(Bmp)
            动画.Steps = 步进速度
            If 动画.Steps < 1 Then
                动画.Steps = 1
            End If
            If 动画.Steps > 100 Then
                动画.Steps = 100
            End If

            '进行动画
            ThreadPoolRunner.TaskRun.Invoke(New Action(AddressOf 动画.ProcessLoop))
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' 淡出
    ''' </summary>
    ''' <param name="Bmp">图片</param>
    ''' <param name="动画间隔时间">动画的间隔时间(单位:秒)</param>
    ''' <param name="回调">动画中每一步的回调函数</param>
    ''' <param name="步进速度">在动画间隔时间进行时，每一步添加的不透明区域宽度</param>
    Public Sub 淡出动画(Bmp As Image, 动画间隔时间 As Single, 回调 As Action(Of Image), Optional 步进速度 As Int32 = 1)
        ' Interval-only fade-out; unlike the interval-only fade-in above, its width is still
        ' clamped and passed to the runner.
        Dim 状态 As New FadeOutImageIntervalState
        状态.Progress = 动画间隔时间
        状态.ImageReady = 回调
        Try
            Dim 动画 As New FadeOutImageIntervalRunner
            动画.Context = 状态
            动画.Source = ImageCopier.NewBitmap.Invoke(Bmp)
            动画.Steps = 步进速度
            If 动画.Steps < 1 Then
                动画.Steps = 1
            End If
            If 动画.Steps > 100 Then
                动画.Steps = 100
            End If

            '进行动画
            ThreadPoolRunner.TaskRun.Invoke(New Action(AddressOf 动画.ProcessLoop))
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' 淡出
    ''' </summary>
    ''' <param name="Bmp">图片</param>
    ''' <param name="回调">动画中每一步的回调函数</param>
    ''' <param name="步进速度">在动画间隔时间进行时，每一步添加的不透明区域宽度</param>
    Public Sub 淡出动画(Bmp As Image, 回调 As Action(Of Image), Optional 步进速度 As Int32 = 1)
        ' Callback-only fade-out; no interval, control or predicate is recorded.
        Dim 状态 As New FadeOutImageCallbackState
        状态.ImageReady = 回调
        Try
            Dim 动画 As New FadeOutImageCallbackRunner
            动画.Context = 状态
            动画.Source = ImageCopier.NewBitmap.Invoke(Bmp)
            动画.Steps = 步进速度
            If 动画.Steps < 1 Then
                动画.Steps = 1
            End If
            If 动画.Steps > 100 Then
                动画.Steps = 100
            End If

            '进行动画
            ThreadPoolRunner.TaskRun.Invoke(New Action(AddressOf 动画.ProcessLoop))
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "控件"

    ''' <summary>
    ''' 淡入
    ''' </summary>
    ''' <param name="Bmp">图片</param>
    ''' <param name="委托控件">用来执行 invoke 的控件</param>
    ''' <param name="回调">动画中每一步的回调函数</param>
    ''' <param name="步进速度">每一步添加的不透明区域宽度</param>
    Public Sub 淡入动画(Bmp As Image, 委托控件 As Control, 回调 As Action(Of Image), Optional 步进速度 As Int32 = 1)
        ' Control fade-in without an interval, using the same Context, Source, Steps and
        ' ProcessLoop runner layout as the fade-out group.
        Dim 状态 As New FadeInImageControlState
        状态.Host = 委托控件
        状态.ImageReady = 回调
        Try
            Dim 动画 As New FadeInImageControlRunner
            动画.Context = 状态
            动画.Source = ImageCopier.NewBitmap.Invoke(Bmp)
            动画.Steps = 步进速度
            If 动画.Steps < 1 Then
                动画.Steps = 1
            End If
            If 动画.Steps > 100 Then
                动画.Steps = 100
            End If

            '进行动画
            ThreadPoolRunner.TaskRun.Invoke(New Action(AddressOf 动画.ProcessLoop))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 淡出
    ''' </summary>
    ''' <param name="Bmp">图片</param>
    ''' <param name="委托控件">用来执行 invoke 的控件</param>
    ''' <param name="回调">动画中每一步的回调函数</param>
    ''' <param name="步进速度">每一步添加的不透明区域宽度</param>
    Public Sub 淡出动画(Bmp As Image, 委托控件 As Control, 回调 As Action(Of Image), Optional 步进速度 As Int32 = 1)
        ' This state names its members Display and Refresh; the runner takes it as Target, holds
        ' the width in Percent and starts from StartRender.
        Dim 状态 As New FadeOutImageControlState
        状态.Display = 委托控件
        状态.Refresh = 回调
        Try
            Dim 动画 As New FadeOutImageControlRunner
            动画.Target = 状态
            动画.Source = ImageCopier.NewBitmap.Invoke(Bmp)
            动画.Percent = 步进速度
            ' Percent is bounded to 1..100 like the other widths; 101 becomes 100.
            If 动画.Percent < 1 Then
                动画.Percent = 1
            End If
            If 动画.Percent > 100 Then
                动画.Percent = 100
            End If

            '进行动画
            ThreadPoolRunner.TaskRun.Invoke(New Action(AddressOf 动画.StartRender))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 淡入
    ''' </summary>
    ''' <param name="Bmp">图片</param>
    ''' <param name="动画间隔时间">动画的间隔时间</param>
    ''' <param name="委托控件">用来执行 invoke 的控件</param>
    ''' <param name="回调">动画中每一步的回调函数</param>
    ''' <param name="步进速度">每一步添加的不透明区域宽度</param>
    Public Sub 淡入动画(Bmp As Image, 动画间隔时间 As Single, 委托控件 As Control, 回调 As Action(Of Image), Optional 步进速度 As Int32 = 1)
        ' The interval parameter is stored in the state's Opacity member, and the width goes to
        ' the runner's Percent.
        Dim 状态 As New FadeInImageControlIntervalState
        状态.Opacity = 动画间隔时间
        状态.Display = 委托控件
        状态.Refresh = 回调
        Try
            Dim 动画 As New FadeInImageControlIntervalRunner
            动画.Target = 状态
            动画.Source = ImageCopier.NewBitmap.Invoke(Bmp)
            动画.Percent = 步进速度
            If 动画.Percent < 1 Then
                动画.Percent = 1
            End If
            If 动画.Percent > 100 Then
                动画.Percent = 100
            End If

            '进行动画
            ThreadPoolRunner.TaskRun.Invoke(New Action(AddressOf 动画.StartRender))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 淡出
    ''' </summary>
    ''' <param name="Bmp">图片</param>
    ''' <param name="动画间隔时间">动画的间隔时间</param>
    ''' <param name="委托控件">用来执行 invoke 的控件</param>
    ''' <param name="回调">动画中每一步的回调函数</param>
    ''' <param name="步进速度">每一步添加的不透明区域宽度</param>
    Public Sub 淡出动画(Bmp As Image, 动画间隔时间 As Single, 委托控件 As Control, 回调 As Action(Of Image), Optional 步进速度 As Int32 = 1)
        ' Fade-out mirror of the overload above, with the same member layout and the StartRender
        ' entry point.
        Dim 状态 As New FadeOutImageControlIntervalState
        状态.Opacity = 动画间隔时间
        状态.Display = 委托控件
        状态.Refresh = 回调
        Try
            Dim 动画 As New FadeOutImageControlIntervalRunner
            动画.Target = 状态
            动画.Source = ImageCopier.NewBitmap.Invoke(Bmp)
            动画.Percent = 步进速度
            If 动画.Percent < 1 Then
                动画.Percent = 1
            End If
            If 动画.Percent > 100 Then
                动画.Percent = 100
            End If

            '进行动画
            ThreadPoolRunner.TaskRun.Invoke(New Action(AddressOf 动画.StartRender))
        Catch ex As Exception
        End Try
    End Sub

#End Region
#End Region

#Region "颜色"

    ''' <summary>
    ''' 获取两种颜色之间指定位置的渐变颜色
    ''' </summary>
    Public Function 获取渐变对应颜色(起始颜色 As Color, 结束颜色 As Color, 获取位置 As Single) As Color
        ' The colour comes entirely from ColorGradientHolder.Blend with both end colours and the
        ' position passed unchanged; no range check is made on the position here.
        Return ColorGradientHolder.Blend.Invoke(起始颜色, 结束颜色, 获取位置)
    End Function

    ''' <summary>
    ''' 获取颜色数组中指定位置的渐变颜色
    ''' </summary>
    Public Function 获取渐变对应颜色(颜色数组 As Color(), 获取位置 As Single) As Color
        ' The colour array and position go to ColorArrayGradientHolder.Blend as they are.
        Return ColorArrayGradientHolder.Blend.Invoke(颜色数组, 获取位置)
    End Function

#End Region

#Region "文件"

    ''' <summary>
    ''' 获取文件夹中的文件列表
    ''' </summary>
    Public Function 获取文件列表(文件夹路径 As String, Optional 包含子文件夹 As Boolean = False, Optional 扩展名列表 As String() = Nothing, Optional 去掉完整路径只保留文件名 As Boolean = False, Optional 去掉扩展名部分 As Boolean = False) As String()
        ' All five arguments reach FileLister.GetFiles unchanged, including a Nothing extension
        ' list.
        Return FileLister.GetFiles.Invoke(文件夹路径, 包含子文件夹, 扩展名列表, 去掉完整路径只保留文件名, 去掉扩展名部分)
    End Function

    ''' <summary>
    ''' 获取文件夹中的文件列表
    ''' </summary>
    Public Function 获取文件列表(文件夹路径 As String, Optional 包含子文件夹 As Boolean = False, Optional 扩展名 As String = "*.*", Optional 去掉完整路径只保留文件名 As Boolean = False, Optional 去掉扩展名部分 As Boolean = False) As String()
        ' A single pattern is wrapped in a one-element array so both overloads share
        ' FileLister.GetFiles; the default "*.*" travels as that element.
        Return FileLister.GetFiles.Invoke(文件夹路径, 包含子文件夹, New String() {扩展名}, 去掉完整路径只保留文件名, 去掉扩展名部分)
    End Function

#End Region

#Region "资源"

    ''' <summary>
    ''' 遍历资源
    ''' </summary>
    Public Sub 遍历资源(R As ResourceManager, 操作 As Action(Of KeyValuePair(Of String, Object)))
        ' The resource set is requested for the culture returned by
        ' ResourceCultureHolder.CurrentUICulture, with createIfNotExists and tryParents both True,
        ' so it can be loaded on demand and fall back to parent cultures.
        Dim 枚举器 As IDictionaryEnumerator = R.GetResourceSet(ResourceCultureHolder.CurrentUICulture.Invoke(), True, True).GetEnumerator()
        ' Each entry is visited once; its key is converted with CStr and paired with its value
        ' before the action runs.
        While 枚举器.MoveNext()
            操作(New KeyValuePair(Of String, Object)(CStr(枚举器.Key), 枚举器.Value))
        End While
    End Sub

    ''' <summary>
    ''' 遍历资源，操作返回 True 时停止
    ''' </summary>
    Public Sub 遍历资源(R As ResourceManager, 操作 As Func(Of KeyValuePair(Of String, Object), Boolean))
        Dim 枚举器 As IDictionaryEnumerator = R.GetResourceSet(ResourceCultureHolder.CurrentUICulture.Invoke(), True, True).GetEnumerator()
        While 枚举器.MoveNext()
            ' A True result leaves the loop at once, so entries after it are skipped; False moves
            ' on to the next entry.
            If 操作(New KeyValuePair(Of String, Object)(CStr(枚举器.Key), 枚举器.Value)) Then
                Exit While
            End If
        End While
    End Sub

    ''' <summary>
    ''' 找到资源
    ''' </summary>
    Public Function 找到资源(R As ResourceManager, 资源名称 As String) As Object
        ' GetObject is called without a culture argument, so it resolves against the calling
        ' thread's current UI culture.
        Return R.GetObject(资源名称)
    End Function

#End Region

#Region "数据"

    ''' <summary>
    ''' 取值，值为 DBNull 时返回指定值
    ''' </summary>
    Public Function 取值(Dt As DataTable, 行号 As Integer, 列名 As String, Optional DBNull时返回值 As Object = "") As Object
        ' Indexing by row number and column name throws for an out-of-range row or an unknown
        ' column; only a DBNull value is replaced.
        Dim 值 As Object = Dt.Rows(行号)(列名)
        ' Only DBNull is swapped for the fallback; any other stored value, such as 0 or False, is
        ' returned as is.
        If IsDBNull(值) Then
            Return DBNull时返回值
        End If
        Return 值
    End Function

    ''' <summary>
    ''' 取值，值为 DBNull 时返回指定值
    ''' </summary>
    Public Function 取值(Dt As DataTable, 行号 As Integer, 列号 As Integer, Optional DBNull时返回值 As Object = "") As Object
        Dim 值 As Object = Dt.Rows(行号)(列号)
        If IsDBNull(值) Then
            Return DBNull时返回值
        End If
        Return 值
    End Function

    ''' <summary>
    ''' 取值，列不存在或值为 DBNull 时返回指定值
    ''' </summary>
    Public Function 取值(Dt As DataRow, 列名 As String, Optional DBNull时返回值 As Object = "") As Object
        ' The filter carries the requested name into its Matches method, which
        ' ColumnMatcher.AnyColumn applies to the columns of the row's table.
        Dim 过滤 As New ColumnNameFilter
        过滤.ColumnName = 列名
        ' If no column matches, the fallback is returned before the row is indexed, so a missing
        ' column does not raise the indexer's exception.
        If Not ColumnMatcher.AnyColumn.Invoke(Dt.Table.Columns, New Func(Of DataColumn, Boolean)(AddressOf 过滤.Matches)) Then
            Return DBNull时返回值
        End If
        Dim 值 As Object = Dt(过滤.ColumnName)
        If IsDBNull(值) Then
            Return DBNull时返回值
        End If
        Return 值
    End Function

    ''' <summary>
    ''' 取值，值为 DBNull 时返回指定值
    ''' </summary>
    Public Function 取值(Dt As DataRow, 列号 As Integer, Optional DBNull时返回值 As Object = "") As Object
        ' This ordinal overload has no existence check, so an out-of-range column number throws.
        Dim 值 As Object = Dt(列号)
        If IsDBNull(值) Then
            Return DBNull时返回值
        End If
        Return 值
    End Function

#End Region

#Region "文本"

    ''' <summary>
    ''' 依次按指定长度提取文本
    ''' </summary>
    Public Function 线性提取(源文本 As String, ParamArray 依次提取的长度 As UInteger()) As String()
        ' The text and length list go to TextCutter.CutByLengths unchanged; through ParamArray the
        ' lengths can be written inline, as in 线性提取(s, 2, 3).
        Return TextCutter.CutByLengths.Invoke(源文本, 依次提取的长度)
    End Function

    ''' <summary>
    ''' 插入字符串数组
    ''' </summary>
    Public Function 插入字符串数组(源数组 As String(), 要插入的数组 As String()) As String
        ' Both arrays go to ArrayInterleaver.Interleave, and its single String result is returned.
        Return ArrayInterleaver.Interleave.Invoke(源数组, 要插入的数组)
    End Function

    ''' <summary>
    ''' 插入字符串数组
    ''' </summary>
    Public Function 插入字符串数组(源数组 As String(), 要插入的字符串 As String) As String
        ' The array and the inserted string are forwarded to StringJoiner.Join.
        Return StringJoiner.Join.Invoke(源数组, 要插入的字符串)
    End Function

#End Region

#Region "对象"

    ''' <summary>
    ''' 清空字段和属性值
    ''' </summary>
    Public Sub 清空字段和属性值(Of T As Class)(对象 As T)
        ' The reset is done entirely by ObjectResetter.ResetToDefaults; the T As Class constraint
        ' limits callers to reference types.
        ObjectResetter.ResetToDefaults.Invoke(对象)
    End Sub

    ''' <summary>
    ''' 将集合分为指定段数
    ''' </summary>
    Public Function 分段(Of T)(C As ICollection(Of T), 段数 As UInteger) As List(Of List(Of T))
        ' Zero segments would divide by zero below, so it is rejected first with a general
        ' Exception.
        If 段数 = 0 Then
            Throw New Exception("")
        End If
        ' The If yields 段数 either way, so the base size is Count \ 段数 in integer division: 10
        ' items in 3 segments gives 3, and 2 items in 5 segments gives 0.
        Dim 每段数量 As Integer = CInt(C.Count \ If(C.Count Mod 段数 = 0, 段数, 段数))
        Dim 结果 As New List(Of List(Of T))
        ' One pass per requested segment; segment i covers indices i*size through i*size+size-1.
        For i As Integer = 0 To CInt(段数 - 1)
            Dim 当前段 As New List(Of T)
            For m As Integer = 0 To 每段数量 - 1
                ' Ends a segment early once its index range runs past the end of the collection.
                If i * 每段数量 + m >= C.Count Then
                    Exit For
                End If
                当前段.Add(C.ElementAtOrDefault(i * 每段数量 + m))
            Next
            ' The last segment also takes every item beyond the base ranges: 10 items in 3
            ' segments give 0-2, 3-5 and 6-9, so the last holds four.
            If i = 段数 - 1 AndAlso i * 每段数量 + 每段数量 < C.Count Then
                Dim 起点 As Integer = i * 每段数量 + 每段数量
                For o As Integer = 起点 To C.Count - 1
                    当前段.Add(C.ElementAtOrDefault(o))
                Next
            End If
            ' Empty segments are dropped, so the result can be shorter than 段数. With 2 items in 5
            ' segments the size is 0, the first four stay empty and the last takes both items,
            ' giving one list. An empty collection yields an empty list.
            If 当前段.Count <> 0 Then
                结果.Add(当前段)
            End If
        Next
        Return 结果
    End Function

#End Region

End Module
End Namespace
