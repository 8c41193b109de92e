Imports System.Text.RegularExpressions
Imports Testapi.TY

' Mono's loader and WinForms fail now and then when tests load assemblies (CreateObject scans the folder) and open
' windows at the same time: the tests of this assembly run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>TY helper modules for text and time: TYZZ正则, TYSJSF时间算法, TYZX杂项.</summary>
Public Class TYTextTests
    <Fact>
    Public Sub Regex_splits_replaces_finds_all_and_tests()
        Assert.Equal({"a", "b", "c"}, TYZZ正则.分割("a1b22c", "\d+"))
        Assert.Equal("a#b#c", TYZZ正则.替换("a1b22c", "\d+", "#"))
        Assert.Equal({"1", "22"}, TYZZ正则.查找("a1b22c", "\d+"))
        Assert.True(TYZZ正则.验证("abc123", "\d+"))
        Assert.False(TYZZ正则.验证("ABC", "^[a-z]+$"))
    End Sub

    <Fact>
    Public Sub Lunar_date_text_weekday_removal_date_add_and_diff()
        Assert.Equal("甲辰(龙)年正月初一", 显示农历(2024, 2, 10))
        Assert.Equal("癸卯(兔)年三月初一", 显示农历(2023, 4, 20)) ' the month after the leap second month of 2023
        Assert.Equal("2009年7月23日 11:29:35", 时间转换去除星期("2009年7月23日 星期四 11:29:35"))
        Assert.Equal("2009年12月23日 11:29:35", 时间转换去除星期("2009年12月23日 星期三 11:29:35"))
        Assert.Equal(#6/12/2021 8:17:33 AM#, CDate(添加时间("2021/06/04 08:17:33", "d", 8)))
        Assert.Equal(16L, 计算2个时间间隔("2021-06-04 08:17:33", "2021-06-20 09:01:11", "d"))
    End Sub

    <Fact>
    Public Sub Stopwatch_prints_the_time_after_a_delay_with_its_file_and_line()
        Dim out As New IO.StringWriter(), console0 = Console.Out
        Console.SetOut(out)
        Try
            Dim watch As New TYSJSF时间算法.计算运行时间()
            watch.计时开始()
            延时(150)
            watch.计时结束()
        Finally
            Console.SetOut(console0)
        End Try
        Dim m = Regex.Match(out.ToString(), "调试输出 TYSJSF时间算法\.vb 第 \d+ 行：(\S+)")
        Assert.True(m.Success, out.ToString())
        Assert.InRange(TimeSpan.Parse(m.Groups(1).Value).TotalMilliseconds, 150, 10000)
    End Sub
End Class
