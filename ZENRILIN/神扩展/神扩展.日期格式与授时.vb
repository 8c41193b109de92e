Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' 从网络获取授时时间
    ''' </summary>
    ''' <param name="Dt">缺省</param>
    <Extension()>
    Public Function 从网络获取授时时间(Dt As Date) As Date
        Return Now
    End Function
    Public Function 从网络获取授时时间() As Date
        Return Now
    End Function

    ''' <summary>
    ''' 将时间同步到操作系统
    ''' </summary>
    ''' <param name="Dt"></param>
    <Extension()>
    Public Function 同步至操作系统(Dt As Date) As Boolean

        ' The returned Boolean is passed straight back from RTing.SetLocalTime, with no conversion
        ' of Dt beforehand.
        Return (RTing.SetLocalTime(Dt))

    End Function


    ''' <summary>
    ''' 将时间 以 "yyyy" & 年份分割符 & "MM" & 年份分割符 & "dd" & " " & "HH" & 时分秒分割符 & "mm" & 时分秒分割符 & "ss" 形式拼接
    ''' </summary>
    ''' <param name="Dt"></param>
    ''' <param name="年份分割符">默认: -</param>
    ''' <param name="使用24小时制">默认 True</param>
    ''' <param name="包含毫秒部分">默认 False</param>
    ''' <returns></returns>
    <Extension()>
    Public Function 年月日时分秒(Dt As Date, Optional 使用24小时制 As Boolean = True, Optional 包含毫秒部分 As Boolean = False, Optional 年份分割符 As Char = "-", Optional 时分秒分割符 As Char = ":") As String
        Dim YY As String
        Dim MM As String
        Dim DD As String
        Dim hh As String
        Dim mi As String
        Dim ss As String
        Dim ms As String
        Dim 日期部分 As String
        Dim 时间部分 As String

        '年份
        YY = Dt.Year

        '月份
        MM = Dt.Month

        '分钟
        mi = Dt.Minute

        '日期
        DD = Dt.Day

        '秒
        ss = Dt.Second

        '时
        hh = Dt.Hour

        '换算12小时制
        If 使用24小时制 = False Then
            ' Hours 13 to 23 are shifted, so 13 becomes 1, and hour 0 becomes 12.
            If Dt.Hour > 12 Then
                hh = Dt.Hour - 12
            ElseIf Dt.Hour = 0 Then
                hh = 12
            End If
        End If

        '毫秒
        ms = Dt.Millisecond

        ' Zero padding applies only in 24-hour mode. For example, month 3 becomes "03" and
        ' millisecond 7 becomes "007". In 12-hour mode the parts keep their natural width.
        If 使用24小时制 Then
            MM = MM.PadLeft(2, "0"c)
            mi = mi.PadLeft(2, "0"c)
            DD = DD.PadLeft(2, "0"c)
            hh = hh.PadLeft(2, "0"c)
            ms = ms.PadLeft(3, "0"c)
            ss = ss.PadLeft(2, "0"c)
        End If

        ' A null char, an empty value or "T" joins year, month and day with nothing between them,
        ' so month 3 and day 5 give year followed by "0305".
        If 年份分割符 = vbNullChar OrElse 年份分割符 = "" OrElse 年份分割符 = "T" Then
            日期部分 = String.Format("{0}{1}{2}", YY, MM, DD)
        Else
            日期部分 = String.Format("{0}{1}{2}{3}{4}", YY, 年份分割符, MM, 年份分割符, DD)
        End If

        If 时分秒分割符 = vbNullChar OrElse 时分秒分割符 = "" OrElse 时分秒分割符 = "T" Then
            时间部分 = String.Format("{0}{1}{2}{3}", hh, mi, ss, If(包含毫秒部分, String.Format(".{0}", ms), ""))
        Else
            时间部分 = String.Format("{0}{1}{2}{3}{4}{5}", hh, 时分秒分割符, mi, 时分秒分割符, ss, If(包含毫秒部分, String.Format(".{0}", ms), ""))
        End If

        ' The date and time parts are always joined by one space, whatever separators were given.
        Return String.Format("{0} {1}", 日期部分, 时间部分)
    End Function


    ''' <summary>
    ''' 获猎指定日期所在月份的第一天
    ''' </summary>
    ''' <param name="Dt">缺省</param>
    ''' <returns></returns>
    <Extension()>
    Public Function 本月第一天(Dt As Date) As Date
        ' The time of day is kept and only the day changes. Milliseconds are dropped because the
        ' constructor gets no millisecond argument.
        Return New Date(Dt.Year, Dt.Month, 1, Dt.Hour, Dt.Minute, Dt.Second)
    End Function

    ''' <summary>
    ''' 获猎指定日期所在月份的最后一天
    ''' </summary>
    ''' <param name="Dt">缺省</param>
    ''' <returns></returns>
    <Extension()>
    Public Function 本月最后一天(Dt As Date) As Date
        ' DaysInMonth accounts for leap years, so February of a leap year gives day 29.
        Return New Date(Dt.Year, Dt.Month, Date.DaysInMonth(Dt.Year, Dt.Month), Dt.Hour, Dt.Minute, Dt.Second)
    End Function

    ''' <summary>
    ''' 获取指定日期在本周是第几个工作日
    ''' </summary>
    ''' <param name="Dt"></param>
    ''' <returns></returns>
    <Extension>
    Public Function 星期(Dt As Date) As Integer
        ' This is the DayOfWeek enum value as an integer, where Sunday is 0 and Saturday is 6.
        Return Dt.DayOfWeek
    End Function

    ''' <summary>
    ''' 以 "yyyy" & 年份分割符 & "MM" & 年份分割符 & "dd" 形式拼接
    ''' </summary>
    ''' <param name="Dt"></param>
    ''' <param name="年份分割符"></param>
    ''' <param name="使用两位值"></param>
    ''' <returns></returns>
    <Extension()>
    Public Function 年月日(Dt As Date, Optional 年份分割符 As String = "-", Optional 使用两位值 As Boolean = True) As String
        Dim YY As String
        Dim MM As String
        Dim DD As String
        Dim 用 As String
        Dim 结果 As String

        '年份
        YY = Dt.Year

        '月份
        MM = Dt.Month

        '日期
        DD = Dt.Day

        If 使用两位值 Then
            MM = MM.PadLeft(2, "0"c)
            DD = DD.PadLeft(2, "0"c)
        End If

        用 = 年份分割符
        ' The "年" separator always pads month and day to two digits, whatever 使用两位值 says.
        If 用 = "年" Then
            Return String.Format("{0}年{1}月{2}日", YY, MM.PadLeft(2, "0"c), DD.PadLeft(2, "0"c))
        End If

        If 年份分割符 = vbNullChar OrElse 年份分割符 = "" OrElse 年份分割符 = "T" Then
            结果 = String.Format("{0}{1}{2}", YY, MM, DD)
        Else
            结果 = String.Format("{0}{1}{2}{3}{4}", YY, 用, MM, 用, DD)
        End If

        Return 结果
    End Function
End Module
End Namespace
