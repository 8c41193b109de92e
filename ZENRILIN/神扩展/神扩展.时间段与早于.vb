' Extension methods on Date that compare times at a chosen precision from 时间比较精确度. Each comparison
' first truncates both values to that precision. It does this by rebuilding each value with the
' finer fields reset: time parts become zero, and the day becomes 1 at month precision. 位于时间段 runs
' an inclusive lower-bound check and then an inclusive upper-bound check, while 早于 runs one strict
' comparison.
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.CompilerServices

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' 比较时间范围
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="开始时间"></param>
    ''' <param name="结束时间"></param>
    ''' <returns></returns>
    <Extension>
    Public Function 位于时间段(ByVal x As Date, ByVal 开始时间 As Date, ByVal 结束时间 As Date, Optional 比较范围到 As 时间比较精确度 = 时间比较精确度.秒) As Boolean
        ' 有效时间 holds the lower-bound result and 比较结果 the upper-bound result.
        Dim 比较结果 As Boolean
        Dim 有效时间 As Boolean
        ' Truncation makes differences finer than the precision invisible. At 分, 10:30:59 and
        ' 10:30:05 both become 10:30:00 and count as equal. Milliseconds are dropped even at 秒.
        Select Case 比较范围到
            Case 时间比较精确度.秒
                有效时间 = New Date(x.Year, x.Month, x.Day, x.Hour, x.Minute, x.Second) >= New Date(开始时间.Year, 开始时间.Month, 开始时间.Day, 开始时间.Hour, 开始时间.Minute, 开始时间.Second)
            Case 时间比较精确度.分
                有效时间 = New Date(x.Year, x.Month, x.Day, x.Hour, x.Minute, 0) >= New Date(开始时间.Year, 开始时间.Month, 开始时间.Day, 开始时间.Hour, 开始时间.Minute, 0)
            Case 时间比较精确度.时
                有效时间 = New Date(x.Year, x.Month, x.Day, x.Hour, 0, 0) >= New Date(开始时间.Year, 开始时间.Month, 开始时间.Day, 开始时间.Hour, 0, 0)
            Case 时间比较精确度.日
                有效时间 = New Date(x.Year, x.Month, x.Day) >= New Date(开始时间.Year, 开始时间.Month, 开始时间.Day)
            Case 时间比较精确度.月
                有效时间 = New Date(x.Year, x.Month, 1) >= New Date(开始时间.Year, 开始时间.Month, 1)
            ' At year precision the Year integers are compared directly, with no Date built.
            Case 时间比较精确度.年
                有效时间 = x.Year >= 开始时间.Year
            ' Any precision value not listed falls back to comparing only the calendar day.
            Case Else
                有效时间 = x.Date >= 开始时间.Date
        End Select
        ' The end bound is only checked once the start bound passes. Both bounds are inclusive, so
        ' a value equal to either bound at the precision returns True. If the start is later than
        ' the end, no value can pass.
        If 有效时间 = False Then Return False
        Select Case 比较范围到
            Case 时间比较精确度.秒
                比较结果 = New Date(x.Year, x.Month, x.Day, x.Hour, x.Minute, x.Second) <= New Date(结束时间.Year, 结束时间.Month, 结束时间.Day, 结束时间.Hour, 结束时间.Minute, 结束时间.Second)
            Case 时间比较精确度.分
                比较结果 = New Date(x.Year, x.Month, x.Day, x.Hour, x.Minute, 0) <= New Date(结束时间.Year, 结束时间.Month, 结束时间.Day, 结束时间.Hour, 结束时间.Minute, 0)
            Case 时间比较精确度.时
                比较结果 = New Date(x.Year, x.Month, x.Day, x.Hour, 0, 0) <= New Date(结束时间.Year, 结束时间.Month, 结束时间.Day, 结束时间.Hour, 0, 0)
            Case 时间比较精确度.日
                比较结果 = New Date(x.Year, x.Month, x.Day) <= New Date(结束时间.Year, 结束时间.Month, 结束时间.Day)
            Case 时间比较精确度.月
                比较结果 = New Date(x.Year, x.Month, 1) <= New Date(结束时间.Year, 结束时间.Month, 1)
            Case 时间比较精确度.年
                比较结果 = x.Year <= 结束时间.Year
            Case Else
                比较结果 = x.Date <= 结束时间.Date
        End Select
        Return 比较结果
    End Function

    ''' <summary>
    ''' 时间比较范围
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <param name="比较范围到"></param>
    ''' <returns></returns>
    <Extension>
    Public Function 早于(ByVal x As Date, ByVal y As Date, Optional 比较范围到 As 时间比较精确度 = 时间比较精确度.秒) As Boolean
        Dim 比较结果 As Boolean
        ' The comparison is strict, so values equal at the precision give False. At 日, two times
        ' on the same day are not earlier than each other.
        Select Case 比较范围到
            Case 时间比较精确度.秒
                比较结果 = New Date(x.Year, x.Month, x.Day, x.Hour, x.Minute, x.Second) < New Date(y.Year, y.Month, y.Day, y.Hour, y.Minute, y.Second)
            Case 时间比较精确度.分
                比较结果 = New Date(x.Year, x.Month, x.Day, x.Hour, x.Minute, 0) < New Date(y.Year, y.Month, y.Day, y.Hour, y.Minute, 0)
            Case 时间比较精确度.时
                比较结果 = New Date(x.Year, x.Month, x.Day, x.Hour, 0, 0) < New Date(y.Year, y.Month, y.Day, y.Hour, 0, 0)
            Case 时间比较精确度.日
                比较结果 = New Date(x.Year, x.Month, x.Day) < New Date(y.Year, y.Month, y.Day)
            Case 时间比较精确度.月
                比较结果 = New Date(x.Year, x.Month, 1) < New Date(y.Year, y.Month, 1)
            Case 时间比较精确度.年
                比较结果 = x.Year < y.Year
            Case Else
                比较结果 = x.Date < y.Date
        End Select
        Return 比较结果
    End Function

End Module

End Namespace
