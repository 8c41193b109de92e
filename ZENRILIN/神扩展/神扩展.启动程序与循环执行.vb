Imports System.Runtime.CompilerServices
Imports System.Management
Imports System.Reflection
Imports System.Windows.Forms

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

#Region "扩展TreeView"

    ''' <summary>
    ''' 绑定TreeView节点拖放,同一个TreeView只绑定一次
    ''' </summary>
    ''' <param name="Tv"></param>
    ''' <param name="允许被拖放的节点级别"></param>
    ''' <param name="允许拖放到的节点级别"></param>
    ''' <param name="绑定拖放事件">节点拖放完毕时执行的事件</param>
    Public Sub 允许拖放节点(Tv As TreeView, 允许被拖放的节点级别 As UInteger(), 允许拖放到的节点级别 As UInteger(), 绑定拖放事件 As TV节点拖放.节点拖放完毕EventHandler)

        ' Each TreeView is registered once. A second call returns here without changing levels or
        ' handler, so call 禁止拖放节点 first to change the settings.
        If 包含(_dragDropNodes, Function(x) x.绑定的tv Is Tv) Then Return

        Dim 配置 = New TV节点拖放()
        With 配置
            .绑定TV(Tv)
            .允许拖放到节点级别 = 允许拖放到的节点级别
            .允许被拖放节点级别 = 允许被拖放的节点级别

            AddHandler .节点拖放完毕, 绑定拖放事件
        End With
        添加(_dragDropNodes, 配置, False)

    End Sub

    ''' <summary>
    ''' 禁止拖放节点
    ''' </summary>
    ''' <param name="Tv"></param>
    <Extension()>
    Public Sub 禁止拖放节点(Tv As TreeView)
        Try
            遍历(_dragDropNodes, Function(x)
                                    If x.绑定的tv Is Tv Then
                                        移除(_dragDropNodes, x)
                                    End If
                                End Function)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 拖放时自动展开鼠标经过的节点,注意一个窗体里的TreeView 只能设置一个节点可以展开
    ''' </summary>
    ''' <param name="Tv"></param>
    ''' <param name="自动展开"></param>
    <Extension()>
    Public Sub 拖放时自动展开鼠标经过的节点(Tv As TreeView, 自动展开 As Boolean)
        ' This only changes an existing registration. On a TreeView not yet passed to 允许拖放节点 the
        ' call does nothing.
        Dim TvDrop = 其中一个(_dragDropNodes, Function(x) x.绑定的tv Is Tv)
        If TvDrop IsNot Nothing Then
            TvDrop.自动展开拖放时经过的节点 = 自动展开
        End If
    End Sub
#End Region

#Region "扩展集合,计次器或者其他集合的条目数量"
    ''' <summary>
    ''' 获取数组,集合类的长度,必须集合是 Array,ArrayList,List,TagInfo,或者其他的集合类型才有用,单个或者单行文本类型的对象获取长度时为0,空对象长度为0
    ''' </summary>
    ''' <param name="C">例如 Array,ArrayList,List等 Array.length,List.count,TagInfo.Count</param>
    ''' <returns></returns>
    <Extension()>
    Public Function 长度(C As ICollection) As Integer
        ' Nothing and an empty collection both give 0, so the result cannot tell them apart.
        If C Is Nothing Then Return 0

        Return C.Count
    End Function
    ''' <summary>
    ''' 获取对象集合的数量,例如 计次器.获取数量() 效果上和长度相同
    ''' </summary>
    ''' <param name="C"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 数量(C As ICollection) As Integer
        If C Is Nothing Then Return 0

        Return C.Count
    End Function
    ''' <summary>
    ''' 获取对象集合是否具有内容,长度不为0 返回TRUE,否则或者为空返回False
    ''' </summary>
    ''' <param name="C"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 存在且不为空(C As ICollection) As Boolean
        If C Is Nothing Then Return False

        ' Nothing counts as empty here, so a False result does not mean the collection exists.
        Return C.Count <> 0
    End Function
#End Region

#Region "扩展字符长度"
    ''' <summary>
    ''' 获取字符串长度,为兼容原命名规则以免混淆,不建议使用,建议使用 变量.长度
    ''' </summary>
    ''' <param name="C"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 长度(C As String) As Integer
        ' Unlike the ICollection overload there is no Nothing check, so a Nothing string throws
        ' NullReferenceException.
        Return C.Length
    End Function
#End Region

#Region "扩展时间"
    ''' <summary>
    ''' 获取昨天日期,直接 输出 取昨天(变量) 即可,比如取昨天(现在)  '结果 2024-2-8
    ''' </summary>
    ''' <param name="Dt"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 昨天(Dt As DateTime) As DateTime
        ' The time of day is kept, and month and leap-year boundaries are crossed: 2024-03-01
        ' 10:00 gives 2024-02-29 10:00.
        Return Dt.AddDays(-1)
    End Function
    ''' <summary>
    ''' 获取明天日期,直接 输出 取明天(变量) 即可,比如取明天(现在)  '结果 2024-2-10
    ''' </summary>
    ''' <param name="Dt"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 明天(Dt As DateTime) As DateTime
        Return Dt.AddDays(1)
    End Function
    ''' <summary>
    ''' 获取前天日期,直接 输出 取前天(变量) 即可,比如取前天(现在)  '结果 2024-2-7
    ''' </summary>
    ''' <param name="Dt"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 前天(Dt As DateTime) As DateTime
        Return Dt.AddDays(-2)
    End Function
    ''' <summary>
    ''' 获取后天日期,直接 输出 取后天(变量) 即可,比如取后天(现在)  '结果 2024-2-11
    ''' </summary>
    ''' <param name="Dt"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 后天(Dt As DateTime) As DateTime
        Return Dt.AddDays(2)
    End Function
    ''' <summary>
    ''' 获取去年日期,直接 输出 取去年(变量) 即可,比如取去年(现在)  '结果 2023-2-9
    ''' </summary>
    ''' <param name="Dt"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 去年(Dt As DateTime) As DateTime
        ' AddYears clamps a leap day: 2024-02-29 gives 2023-02-28.
        Return Dt.AddYears(-1)
    End Function
    ''' <summary>
    ''' 获取明年日期,直接 输出 取明年(变量) 即可,比如取明年(现在)  '结果 2025-2-9
    ''' </summary>
    ''' <param name="Dt"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 明年(Dt As DateTime) As DateTime
        Return Dt.AddYears(1)
    End Function
    ''' <summary>
    ''' 获取前年日期,直接 输出 取前年(变量) 即可,比如取前年(现在)  '结果 2022-2-9
    ''' </summary>
    ''' <param name="Dt"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 前年(Dt As DateTime) As DateTime
        Return Dt.AddYears(-2)
    End Function
    ''' <summary>
    ''' 获取后年日期,直接 输出 取后年(变量) 即可,比如取后年(现在)  '结果 2026-2-9
    ''' </summary>
    ''' <param name="Dt"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 后年(Dt As DateTime) As DateTime
        Return Dt.AddYears(2)
    End Function
    ''' <summary>
    ''' 获取上个月日期,直接 输出 取上个月(变量) 即可,比如取上个月(现在)  '结果 2024-1-9
    ''' </summary>
    ''' <param name="Dt"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 上个月(Dt As DateTime) As DateTime
        ' AddMonths clamps to the last valid day: 2024-03-31 gives 2024-02-29.
        Return Dt.AddMonths(-1)
    End Function
    ''' <summary>
    ''' 获取下个月日期,直接 输出 取下个月(变量) 即可,比如取下个月(现在)  '结果 2024-3-9
    ''' </summary>
    ''' <param name="Dt"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 下个月(Dt As DateTime) As DateTime
        ' 2024-01-31 gives 2024-02-29 for the same reason.
        Return Dt.AddMonths(1)
    End Function


#End Region

#Region "循环执行"

    ''' <summary>
    ''' 执行直到循环中止条件为true才会停止执行,注意一般情况下循环中止条件最好填写成 索引条件 > 某个范围 ,否则可能死循环到程序崩溃
    ''' </summary>
    ''' <param name="循环中止条件">循环中止条件就是返回true即表示中止执行,否则会一直执行 执行的方法,可以理解为执行方法直到不符合循环中止条件,例如执行索引++的方法,索引>5时停止循环</param>
    ''' <param name="执行的方法">需要执行的方法</param>
    ''' <param name="循环间隔时间">默认为 0 不延迟,单无限循环必须填写参数保持延迟,否则UI卡顿会引起假死,单位 毫秒 ,保证期望的循环时间足够长,否则可能不会在执行 循环中止条件时中止</param>
    <Extension()>
    Public Sub 循环执行(循环中止条件 As Func(Of Boolean), 执行的方法 As Action, Optional 循环间隔时间 As Long = 0)
        Do
            ' The condition is checked before the first run, so if it is already True the action
            ' never runs.
            If 循环中止条件.Invoke() Then Exit Do
            执行的方法.Invoke()

            ' Zero skips the wait entirely. CInt throws OverflowException for intervals above
            ' Integer.MaxValue, 2147483647 ms, about 24.8 days.
            If 循环间隔时间 = 0 Then Continue Do
            延时(CInt(循环间隔时间), False)
        Loop
    End Sub
    ''' <summary>
    ''' 无限循环执行方法,无无中断条件,请谨慎使用,一般要保持 循环间隔时间,达到UI不假死
    ''' </summary>
    ''' <param name="执行的方法">需要执行的方法</param>
    <Extension()>
    Public Sub 循环执行(执行的方法 As Action)
        ' There is no exit condition; only an exception thrown by the action ends this loop.
        Do
            执行的方法.Invoke()
        Loop
    End Sub
    ''' <summary>
    ''' 无限循环执行方法,建议有循环间隔时间,无中断循环条件,请谨慎使用,一般要保持 循环间隔时间,达到UI不假死
    ''' </summary>
    ''' <param name="执行的方法">需要执行的方法</param>
    ''' <param name="循环间隔时间">默认为 0 不延迟,单无限循环必须填写参数保持延迟,否则UI卡顿会引起假死,单位 毫秒 </param>
    <Extension()>
    Public Sub 循环执行(执行的方法 As Action, Optional 循环间隔时间 As Long = 0)
        Do
            执行的方法.Invoke()

            If 循环间隔时间 = 0 Then Continue Do
            延时(CInt(循环间隔时间), False)
        Loop
    End Sub

    ''' <summary>
    ''' 异步循环执行,执行至循环中止条件为True,新建线程执行,和线程代码执行是异步的,不需要等待当前方法执行完毕,不会卡骚UI
    ''' </summary>
    ''' <param name="循环中止条件">循环中止条件就是返回true即表示中止执行,否则会一直执行 执行的方法,可以理解为执行方法直到不符合循环中止条件,例如执行索引++的方法,索引>5时停止循环</param>
    ''' <param name="执行的方法">需要执行的方法</param>
    <Extension()>
    Public Sub 异步循环执行(循环中止条件 As Func(Of Boolean), 执行的方法 As Action) '异步执行 循环执行方法 循环中止条件为True停止
        异步执行(Sub()
                       循环执行(循环中止条件, 执行的方法)
                   End Sub)
    End Sub
    ''' <summary>
    ''' 异步循环执行,一直循环执行,新建线程执行,和线程代码执行是异步的,不需要等待当前方法执行完毕,不会卡骚UI,没有循环间隔
    ''' </summary>
    ''' <param name="执行的方法">需要执行的方法</param>
    <Extension()>
    Public Sub 异步循环执行(执行的方法 As Action)
        异步执行(Sub()
                       循环执行(执行的方法)
                   End Sub)
    End Sub
    ''' <summary>
    ''' 异步循环执行,执行至循环中止条件为True,新建线程执行,和线程代码执行是异步的,不需要等待当前方法执行完毕,不会卡骚UI
    ''' </summary>
    ''' <param name="执行的方法">需要执行的方法</param>
    ''' <param name="循环间隔时间">默认为 0 不延迟</param>
    <Extension()>
    Public Sub 异步循环执行(循环中止条件 As Func(Of Boolean), 执行的方法 As Action, Optional 循环间隔时间 As Long = 0) '异步执行 循环执行方法 循环中止条件为True停止
        异步执行(Sub()
                       循环执行(循环中止条件, 执行的方法, 循环间隔时间)
                   End Sub)
    End Sub
    ''' <summary>
    ''' 异步循环执行,一直循环执行,新建线程执行,和线程代码执行是异步的,不需要等待当前方法执行完毕,不会卡骚UI
    ''' </summary>
    ''' <param name="执行的方法">需要执行的方法</param>
    ''' <param name="循环间隔时间">默认为 0 不延迟</param>
    <Extension()>
    Public Sub 异步循环执行(执行的方法 As Action, Optional 循环间隔时间 As Long = 0)
        异步执行(Sub()
                       循环执行(执行的方法, 循环间隔时间)
                   End Sub)
    End Sub
#End Region

#Region "打开和启动"
    ''' <summary>
    ''' 使用默认程序打开文件
    ''' </summary>
    ''' <param name="文件路径"></param>
    <Extension()>
    Public Function 打开文件(文件路径 As String) As Process
        ' Process.Start with a bare path goes through the shell and may return Nothing when no new
        ' process is started. Exceptions are not caught here, unlike in 启动程序.
        Return Process.Start(文件路径)
    End Function

    ''' <summary>
    ''' 使用指定程序打开文件,此时等同于 启动程序,发送第一个参数为文件路径
    ''' </summary>
    ''' <param name="文件路径"></param>
    ''' <param name="参数"></param>
    <Extension()>
    Public Function 打开文件(文件路径 As String, 参数 As String) As Process
        Return Process.Start(文件路径, 参数)
    End Function

    ''' <summary>
    ''' 启动可执行程序,发送默认参数
    ''' </summary>
    ''' <param name="可执行文件路径"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 启动程序(可执行文件路径 As String) As Process
        ' Any failure, such as a missing file, is swallowed and reported only as Nothing, so the
        ' caller cannot tell why it failed.
        Try
            Dim Pr = 新进程信息(可执行文件路径) '没办法像打开文件一样默认启动,必须使用此方式
            Pr.Start()
            Return Pr
        Catch ex As Exception
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' 启动可执行程序,自定义参数
    ''' </summary>
    ''' <param name="可执行文件路径"></param>
    ''' <param name="参数"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 启动程序(可执行文件路径 As String, 参数 As String) As Process
        Try
            Dim Pr = 新进程信息(可执行文件路径, 参数)
            Pr.Start()
            Return Pr
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 启动可执行程序,发送默认参数,并且等待该进程关闭,默认超时时间 Integer.MaxValue 毫秒
    ''' </summary>
    ''' <param name="可执行文件路径"></param>
    ''' <param name="默认超时时间">默认 Integer.MaxValue 毫秒</param>
    <Extension()>
    Public Function 启动程序并等待进程退出(可执行文件路径 As String, Optional 默认超时时间 As Integer = Integer.MaxValue) As Process
        Try
            Dim Pr = 新进程信息(可执行文件路径) '没办法像打开文件一样默认启动,必须使用此方式
            Pr.Start()
            Pr.WaitForExit(默认超时时间)
            Return Pr
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 启动方法,如果进程启动失败返回Nothing,否则返回进程对象,如果传入的参数为 批处理文件,那么不能找到默认参数,仅默认程序可处理,默认的默认参数为 filename startup parameter *,批处理 使用cmd反而可以
    ''' </summary>
    ''' <param name="可执行文件路径">在控制内,直接输入 系统自带的程序名例如 cmd.exe就可以直接打开命令行,或者输入全路径,但一般情况下需要打开磁盘文件,所以可以跟所需进程的路径</param>
    ''' <param name="参数">程序的参数,可以进入程序后,使用 get-help 程序,或者 程序 -help,/?等</param>
    ''' <param name="默认超时时间">默认 Integer.MaxValue 毫秒</param>
    ''' <returns></returns>
    <Extension()>
    Public Function 启动程序并等待进程退出(可执行文件路径 As String, 参数 As String, Optional 默认超时时间 As Integer = Integer.MaxValue) As Process
        Try
            Dim Pr = 新进程信息(可执行文件路径, 参数) '没办法像打开文件一样默认启动,必须使用此方式
            Pr.Start()
            Pr.WaitForExit(默认超时时间)
            Return Pr
        Catch ex As Exception
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' 排序快捷方式的启动程序方法,如果进程启动失败返回Nothing,否则返回进程对象,如果传入的参数为 批处理文件,那么不能找到默认参数,仅默认程序可处理,默认的默认参数为 filename startup parameter *,批处理 使用cmd反而可以
    ''' </summary>
    ''' <param name="可执行文件路径">在控制内,直接输入 系统自带的程序名例如 cmd.exe就可以直接打开命令行,或者输入全路径,但一般情况下需要打开磁盘文件,所以可以跟所需进程的路径</param>
    ''' <param name="参数">程序的参数,可以进入程序后,使用 get-help 程序,或者 程序 -help,/?等</param>
    ''' <param name="默认超时时间">默认 Integer.MaxValue 毫秒</param>
    ''' <returns></returns>
    <Extension()>
    Public Function 启动程序(可执行文件路径 As String, 参数 As String, Optional 默认超时时间 As Integer = Integer.MaxValue) As Process
        ' Despite the name, this overload also calls 等待退出 before returning, the same as
        ' 启动程序并等待进程退出.
        Try
            Dim Pr = 新进程信息(可执行文件路径, 参数) '没办法像打开文件一样默认启动,必须使用此方式
            Pr.Start()
            Pr.WaitForExit(默认超时时间)
            Return Pr
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
#End Region

#Region "反射执行非公开方法"

    ''' <summary>
    ''' 在子类中访问父类的非公开方法函数过程,或者在任何地方访问其他类的非公开方法函数过程,请谨慎使用,慎用,建议不要用,使用的话尽量定义为公开函数而不是非公开的
    ''' </summary>
    ''' <param name="Tp">方法所属对象类型,不能使用 MeType,必须使用目标要反射调用的类型和方法名</param>
    ''' <param name="目标对象">目标对象要实例化并传入对象,不能使用 Me.MemberwiseClone,必须使用目标实例化对象</param>
    ''' <param name="方法名">需要处理的方法名</param>
    ''' <param name="参数">如果没有参数可以不传,有的话可以传入一个或者多个,可能跟方法尾部的参数名结论</param>
    ''' <returns></returns>
    <Extension()>
    Public Function 执行内部方法(Tp As Type, 目标对象 As Object, 方法名 As String, Optional 参数() As Object = Nothing) As Object '传入类型和对象实例执行非公开方法
        ' IgnoreCase matches the name regardless of case, and Instance plus Static search both
        ' kinds. If more than one overload has the name, GetMethod throws AmbiguousMatchException
        ' instead of picking one.
        Dim ItemBindingFlags = BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or _
                 BindingFlags.NonPublic Or BindingFlags.InvokeMethod
        Dim Mi As System.Reflection.MethodInfo = Tp.GetMethod(方法名, ItemBindingFlags)

        ' A missing method raises a plain Exception carrying the name, not a reflection-specific
        ' exception.
        If Mi Is Nothing Then Throw New Exception("执行内部方法时无效方法名:" & 方法名)

        ' For a static method 目标对象 is ignored. Exceptions raised inside the target reach the
        ' caller wrapped in TargetInvocationException.
        Return Mi.Invoke(目标对象, 参数)
    End Function

    ''' <summary>
    ''' 目标对象必须是静态对象才能使用此方法.在子类中访问父类的非公开方法函数过程,或者在任何地方访问其他类的非公开方法函数过程,请谨慎使用,慎用,建议不要用,使用的话尽量定义为公开函数而不是非公开的
    ''' </summary>
    ''' <param name="目标对象">目标对象要是静态对象才能实现不实例化直接调用方法</param>
    ''' <param name="方法名">需要处理的方法名</param>
    ''' <param name="参数">如果没有参数可以不传,有的话可以传入一个或者多个,可能跟方法尾部的参数名结论</param>
    ''' <returns></returns>
    <Extension()>
    Public Function 执行内部方法(目标对象 As Object, 方法名 As String, Optional 参数() As Object = Nothing) As Object '传入类型和对象实例执行非公开方法
        ' The lookup uses the runtime type of the object, so Nothing here throws
        ' NullReferenceException. Private methods declared on a base class are not found through a
        ' derived type; use the overload that takes Tp for those.
        Dim Tp = 目标对象.GetType
        Dim ItemBindingFlags = BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or _
                              BindingFlags.NonPublic Or BindingFlags.InvokeMethod
        Dim Mi As System.Reflection.MethodInfo = Tp.GetMethod(方法名, ItemBindingFlags)

        If Mi Is Nothing Then Throw New Exception("执行内部方法时无效方法名:" & 方法名)

        Return Mi.Invoke(目标对象, 参数)
    End Function

    ''' <summary>
    ''' 在子类中访问父类的非公开方法函数过程,或者在任何地方访问其他类的非公开方法函数过程,请谨慎使用,慎用,建议不要用,使用的话尽量定义为公开函数而不是非公开的
    ''' </summary>
    ''' <param name="Tp">方法所属对象类型,不能使用 MeType,必须使用目标要反射调用的类型和方法名</param>
    ''' <param name="目标对象">目标对象要实例化并传入对象,不能使用 Me.MemberwiseClone,必须使用目标实例化对象</param>
    ''' <param name="方法名">需要处理的方法名</param>
    ''' <returns></returns>
    <Extension()>
    Public Function 执行内部方法(Tp As Type, 目标对象 As Object, 方法名 As String) As Object '传入类型和对象实例执行非公开方法
        Dim ItemBindingFlags = BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or _
                 BindingFlags.NonPublic Or BindingFlags.InvokeMethod
        Dim Mi As System.Reflection.MethodInfo = Tp.GetMethod(方法名, ItemBindingFlags)

        If Mi Is Nothing Then Throw New Exception("执行内部方法时无效方法名:" & 方法名)

        ' No arguments are passed, so the found method must take no parameters.
        Return Mi.Invoke(目标对象, Nothing)
    End Function

    ''' <summary>
    ''' 在子类中访问父类的非公开方法函数过程,或者在任何地方访问其他类的非公开方法函数过程,请谨慎使用,慎用,建议不要用,使用的话尽量定义为公开函数而不是非公开的
    ''' </summary>
    ''' <param name="Tp">方法所属对象类型,不能使用 MeType,必须使用目标要反射调用的类型和方法名</param>
    ''' <param name="目标对象">目标对象要实例化并传入对象,不能使用 Me.MemberwiseClone,必须使用目标实例化对象</param>
    ''' <param name="方法名">需要处理的方法名,在类名方法名文本中,请不要输入任何其他的字符,否则程序编译不通过,一定不要输入空格或者其他不合法字符,例如 - ()等符号</param>
    ''' <returns></returns>
    <Extension()>
    Public Function 执行内部方法(Tp As Type, 目标对象 As Object, 方法名 As String, 参数 As Object) As Object '传入类型和对象实例执行非公开方法
        Dim ItemBindingFlags = BindingFlags.IgnoreCase Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or _
                  BindingFlags.NonPublic Or BindingFlags.InvokeMethod
        Dim Mi As System.Reflection.MethodInfo = Tp.GetMethod(方法名, ItemBindingFlags)

        If Mi Is Nothing Then Throw New Exception("执行内部方法时无效方法名:" & 方法名)

        ' The single value is always wrapped in a one-element array, so passing Nothing still
        ' sends one Nothing argument, not zero arguments.
        Return Mi.Invoke(目标对象, New Object() {参数})
    End Function

#End Region

End Module
End Namespace
