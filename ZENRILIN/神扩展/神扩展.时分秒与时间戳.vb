Imports System.Drawing.Imaging
Imports System.Runtime.CompilerServices
Imports System.Net.NetworkInformation
Imports ZENRILIN.系统信息.Win32
Imports System.IO
Imports System.Threading

Namespace ZENRILIN.神扩展
    Partial Public Module 神扩展
        ''' <summary>
        ''' 根据 Date 返回时间信息，格式为 时:分:秒
        ''' </summary>
        ''' <param name="Dt">日期对象</param>
        ''' <param name="使用24小时制">使用24小时制</param>
        ''' <param name="包含毫秒部分">是否包含毫秒部分</param>
        ''' <param name="时分秒分割符"></param>
        ''' <returns>格式化好的时间</returns>
        <Extension>
        Public Function 时分秒(Dt As Date, Optional 使用24小时制 As Boolean = True, Optional 包含毫秒部分 As Boolean = False, Optional 时分秒分割符 As Char = ":"c) As String
            Dim 小时 As String
            Dim 分 As String
            Dim 秒 As String
            Dim 时间 As String
            分 = Dt.Minute.ToString
            秒 = Dt.Second.ToString
            小时 = Dt.Hour.ToString
            ' In 12-hour mode, hours 13 to 23 drop by 12, while hour 0 stays 0.
            If 使用24小时制 = False Then
                If Dt.Hour > 12 Then
                    小时 = (Dt.Hour - 12).ToString
                End If
            End If
            Dim 毫秒 = Dt.Millisecond.ToString
            ' Padding applies only in 24-hour mode. 13:05:09 in 12-hour mode gives "1:5:9", and
            ' the milliseconds are not padded either.
            If 使用24小时制 = True Then
                '确定表示时间的位用0填充为两位
                分 = 分.PadLeft(2, "0"c)
                小时 = 小时.PadLeft(2, "0"c)
                毫秒 = 毫秒.PadLeft(3, "0"c)
                秒 = 秒.PadLeft(2, "0"c)
            End If
            '将时间各部分构成一个字符串
            If 时分秒分割符 = vbNullChar OrElse 时分秒分割符 = "" Then
                时间 = 小时 & 分 & 秒 & If(包含毫秒部分, 毫秒, "")
            Else
                时间 = 小时 & 时分秒分割符 & 分 & 时分秒分割符 & 秒 & If(包含毫秒部分, 时分秒分割符 & 毫秒, "")
            End If
            Return 时间
        End Function
        ''' <summary>
        ''' 生成Unix时间戳
        ''' </summary>
        ''' <param name="Dt">时间点</param>
        <Extension>
        Public Function 生成Unix时间戳(Dt As Date) As Long
            ' The epoch is read as UTC midnight and shifted to local time, so Dt is expected in
            ' local time. A UTC Dt comes out off by the local offset.
            Dim unix时间戳的起始时间 As Date = TimeZone.CurrentTimeZone.ToLocalTime(New DateTime(1970, 1, 1))
            Dim interval As TimeSpan = Dt - unix时间戳的起始时间
            ' The fractional part of a second is dropped, so 1.5 s becomes 1. The result covers
            ' the full Long return type.
            Return CLng(Math.Truncate(interval.TotalSeconds))
        End Function
        ''' <summary>
        ''' 由Unix时间戳转换
        ''' </summary>
        ''' <param name="Dt">参考时间点</param>
        ''' <param name="Unix时间戳"></param>
        ''' <returns></returns>
        <Extension>
        Public Function 由Unix时间戳转换(Dt As Date, Unix时间戳 As Long) As Date
            Dim unix时间戳的起始时间 As Date = TimeZone.CurrentTimeZone.ToLocalTime(New DateTime(1970, 1, 1))
            ' One second is 10,000,000 ticks, so 60 becomes 600,000,000 ticks, which is one
            ' minute.
            Dim l As Long = Unix时间戳 * TimeSpan.TicksPerSecond
            Dim t As TimeSpan = New TimeSpan(l)
            Return unix时间戳的起始时间 + t
        End Function
        ''' <summary>
        ''' Unix时间戳转换为日期
        ''' </summary>
        ''' <param name="Unix时间戳"></param>
        <Extension>
        Public Function Unix时间戳转换为日期(Unix时间戳 As Integer) As Date
            Dim unix时间戳的起始时间 As Date = TimeZone.CurrentTimeZone.ToLocalTime(New DateTime(1970, 1, 1))
            Dim l As Long = CLng(Unix时间戳) * TimeSpan.TicksPerSecond
            Dim t As TimeSpan = New TimeSpan(l)
            Return unix时间戳的起始时间 + t
        End Function
        ''' <summary>
        ''' Unix时间戳转换为日期
        ''' </summary>
        ''' <param name="Unix时间戳"></param>
        ''' <returns></returns>
        <Extension>
        Public Function Unix时间戳转换为日期(Unix时间戳 As Long) As Date
            Dim unix时间戳的起始时间 As Date = TimeZone.CurrentTimeZone.ToLocalTime(New DateTime(1970, 1, 1))
            Dim l As Long = Unix时间戳 * TimeSpan.TicksPerSecond
            Dim t As TimeSpan = New TimeSpan(l)
            Return unix时间戳的起始时间 + t
        End Function
        ''' <summary>
        ''' Unix时间戳转换为日期
        ''' </summary>
        ''' <param name="Unix时间戳"></param>
        ''' <returns></returns>
        <Extension>
        Public Function Unix时间戳转换为日期(Unix时间戳 As UInteger) As Date
            Dim unix时间戳的起始时间 As Date = TimeZone.CurrentTimeZone.ToLocalTime(New DateTime(1970, 1, 1))
            Dim l As Long = CLng(Unix时间戳) * TimeSpan.TicksPerSecond
            Dim t As TimeSpan = New TimeSpan(l)
            Return unix时间戳的起始时间 + t
        End Function
        ''' <summary>
        ''' Unix时间戳转换为日期
        ''' </summary>
        ''' <param name="Unix时间戳"></param>
        ''' <returns></returns>
        <Extension>
        Public Function Unix时间戳转换为日期(Unix时间戳 As ULong) As Date
            Dim unix时间戳的起始时间 As Date = TimeZone.CurrentTimeZone.ToLocalTime(New DateTime(1970, 1, 1))
            ' CLng throws OverflowException for values above Long.MaxValue.
            Dim l As Long = CLng(Unix时间戳) * TimeSpan.TicksPerSecond
            Dim t As TimeSpan = New TimeSpan(l)
            Return unix时间戳的起始时间 + t
        End Function
        ''' <summary>
        ''' 获取系统当前时间
        ''' </summary>
        ''' <returns></returns>
        Public Function 当前时间() As Date
            Return Now
        End Function
        ''' <summary>
        ''' 获取 D 中的表示 年 的数值，也可以使用属性
        ''' </summary>
        ''' <param name="D"></param>
        <Extension>
        Public Function 年(D As Date) As Integer
            Return D.Year
        End Function
        ''' <summary>
        ''' 获取 D 中的表示 月 的数值，也可以使用属性
        ''' </summary>
        ''' <param name="D"></param>
        <Extension>
        Public Function 月(D As Date) As Integer
            Return D.Month
        End Function
        ''' <summary>
        ''' 获取 D 中的表示 日 的数值，也可以使用属性
        ''' </summary>
        ''' <param name="D"></param>
        <Extension>
        Public Function 日(D As Date) As Integer
            Return D.Day
        End Function
        ''' <summary>
        ''' 获取 D 中的表示 小时 的数值，也可以使用属性
        ''' </summary>
        ''' <param name="D"></param>
        <Extension>
        Public Function 时(D As Date) As Integer
            Return D.Hour
        End Function
        ''' <summary>
        ''' 获取 D 中的表示 分钟 的数值，也可以使用属性
        ''' </summary>
        ''' <param name="D"></param>
        <Extension>
        Public Function 分(D As Date) As Integer
            Return D.Minute
        End Function
        ''' <summary>
        ''' 获取 D 中的表示 秒 的数值，也可以使用属性
        ''' </summary>
        ''' <param name="D"></param>
        <Extension>
        Public Function 秒(D As Date) As Integer
            Return D.Second
        End Function
        ''' <summary>
        ''' 获取 D 中的表示 毫秒 的数值，也可以使用属性
        ''' </summary>
        ''' <param name="D"></param>
        <Extension>
        Public Function 毫秒(D As Date) As Integer
            Return D.Millisecond
        End Function
        ''' <summary>
        ''' 检测当前是否已连接外网
        ''' </summary>
        Public Function 已连接外网() As Boolean
            ' True means some network interface is up. No remote host is contacted, and any
            ' exception gives False.
            Try
                已连接外网 = NetworkInterface.GetIsNetworkAvailable
            Catch ex As Exception
                已连接外网 = False
            End Try
        End Function
        ''' <summary>
        ''' 将位图转存为字节数组，按位图的原始格式保存，内存位图保存为 Png
        ''' </summary>
        ''' <param name="B">位图对象</param>
        ''' <returns></returns>
        <Extension>
        Public Function 转存为字节数组(B As Bitmap) As Byte()
            Dim mstream0 = New MemoryStream()
            ' A bitmap built in memory has no encoder for its raw format, so it is saved as Png
            ' instead.
            If B.RawFormat.Guid = ImageFormat.MemoryBmp.Guid Then
                B.Save(mstream0, ImageFormat.Png)
            Else
                B.Save(mstream0, B.RawFormat)
            End If
            转存为字节数组 = mstream0.ToArray()
            mstream0.Close()
        End Function
        ''' <summary>
        ''' 将位图转存为字节数组，按指定的保存格式
        ''' </summary>
        ''' <param name="B">位图对象</param>
        ''' <param name="保存格式"></param>
        ''' <returns></returns>
        <Extension>
        Public Function 转存为字节数组(B As Bitmap, 保存格式 As ImageFormat) As Byte()
            Dim mstream0 = New MemoryStream()
            B.Save(mstream0, 保存格式)
            转存为字节数组 = mstream0.ToArray()
            mstream0.Close()
        End Function
        ''' <summary>
        ''' A Bitmap argument resolves to the Bitmap overloads, so only other images reach this one.
        ''' It has no MemoryBmp fallback.
        ''' </summary>
        Public Function 转存为字节数组(B As Image) As Byte()
            Dim mstream0 = New MemoryStream()
            B.Save(mstream0, B.RawFormat)
            转存为字节数组 = mstream0.ToArray()
            mstream0.Close()
        End Function
        Public Function 转存为字节数组(B As Image, 保存格式 As ImageFormat) As Byte()
            Dim mstream0 = New MemoryStream()
            B.Save(mstream0, 保存格式)
            转存为字节数组 = mstream0.ToArray()
            mstream0.Close()
        End Function
        ''' <summary>
        ''' 根据指定条件一次或多次检查是否满足，在指定的时间内多次检查
        ''' </summary>
        ''' <param name="条件">指定一个函数，指示是否满足(返回 True 时)</param>
        ''' <param name="超时时间">指定超时时间，为0时一直检查(毫秒)</param>
        ''' <param name="检查间隔时间">每次检查之间的时间间隔(毫秒)</param>
        Public Sub 延时等待直到(条件 As Func(Of Boolean), Optional 超时时间 As UInteger = 0, Optional 检查间隔时间 As UInteger = 50)
            ' A timeout of 0 waits with no limit. Nothing reports whether the condition was met or
            ' the time ran out, so callers must check the condition again.
            If 超时时间 = 0 Then
                ' The condition is tested before the first sleep, so a condition that is already
                ' true returns at once.
                Do While 条件.Invoke = False
                    ' CInt throws OverflowException for an interval above Int32.MaxValue.
                    Thread.Sleep(CInt(检查间隔时间))
                    ' DoEvents keeps the message loop running on a UI thread, so the window stays
                    ' responsive and UI work that changes the condition can run. Event handlers
                    ' may re-enter here while waiting.
                    Application.DoEvents()
                Loop
            Else
                Dim sw = New Stopwatch()
                sw.Start()
                ' The timeout is checked only after each sleep, so a wait can run up to one
                ' interval past it. With a timeout of 120 and an interval of 50, checks fall at
                ' about 0, 50, 100 and 150 ms, and the wait ends near 150 ms.
                Do While 条件.Invoke = False AndAlso sw.ElapsedMilliseconds < 超时时间
                    Thread.Sleep(CInt(检查间隔时间))
                    Application.DoEvents()
                Loop
                sw.Stop()
            End If
        End Sub
        ''' <summary>
        ''' 根据指定条件一次或多次检查是否满足，在指定的时间内多次检查
        ''' </summary>
        ''' <param name="条件">指定一个函数，指示是否满足(返回 True 时)</param>
        ''' <param name="超时时间">指定超时时间，为0时一直检查(毫秒)</param>
        ''' <param name="检查间隔时间">每次检查之间的时间间隔(毫秒)</param>
        <Extension>
        Public Sub 等待(条件 As Func(Of Boolean), Optional 超时时间 As UInteger = 0, Optional 检查间隔时间 As UInteger = 50)
            延时等待直到(条件, 超时时间, 检查间隔时间)
        End Sub
        ''' <summary>
        ''' 清理当前进程所用的内存
        ''' </summary>
        Public Sub 清理一下内存()
            ' This forces a blocking collection of all generations.
            GC.Collect()
        End Sub
        ''' <summary>
        ''' 获取该表的所有行
        ''' </summary>
        ''' <param name="Obj">DataTable 对象</param>
        ''' <returns></returns>
        <Extension>
        Public Function 所有行(Obj As DataTable) As DataRowCollection
            Return Obj.Rows
        End Function
        ''' <summary>
        ''' 获取该表的所有列
        ''' </summary>
        ''' <param name="Obj">DataTable 对象</param>
        ''' <returns></returns>
        <Extension>
        Public Function 所有列(Obj As DataTable) As DataColumnCollection
            Return Obj.Columns
        End Function
        ''' <summary>
        ''' 获取上一次 Win32 错误信息
        ''' </summary>
        ''' <returns></returns>
        Public Function 捕捉Win32错误信息() As 系统信息.系统错误信息
            Return 系统信息.捕捉Win32错误信息()
        End Function
    End Module
End Namespace
