' Compares two Date values after truncating both to a chosen precision, so components finer than
' that precision are ignored. 晚于 tests strictly later and 已到达 tests later-or-equal, both
' defaulting to second precision.
Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' 判断原时间X是否晚于(年月日分秒)时间Y
    ''' </summary>
    Public Function 晚于(x As Date, y As Date, Optional 比较范围到 As 时间比较精确度 = 时间比较精确度.秒) As Boolean
        Select Case 比较范围到
            Case 时间比较精确度.年
                Return x.Year > y.Year
            Case 时间比较精确度.月
                ' Both dates are moved to day 1, so the 31st and the 1st of the same month compare
                ' equal and the result is False.
                Return New Date(x.Year, x.Month, 1) > New Date(y.Year, y.Month, 1)
            Case 时间比较精确度.日
                Return New Date(x.Year, x.Month, x.Day) > New Date(y.Year, y.Month, y.Day)
            Case 时间比较精确度.时
                Return New Date(x.Year, x.Month, x.Day, x.Hour, 0, 0) > New Date(y.Year, y.Month, y.Day, y.Hour, 0, 0)
            Case 时间比较精确度.分
                Return New Date(x.Year, x.Month, x.Day, x.Hour, x.Minute, 0) > New Date(y.Year, y.Month, y.Day, y.Hour, y.Minute, 0)
            Case 时间比较精确度.秒
                ' Milliseconds are dropped, so 10:00:00.900 is not later than 10:00:00.100.
                Return New Date(x.Year, x.Month, x.Day, x.Hour, x.Minute, x.Second) > New Date(y.Year, y.Month, y.Day, y.Hour, y.Minute, y.Second)
            Case Else
                ' An enum value outside the listed members falls back to whole-day comparison.
                Return x.Date > y.Date
        End Select
    End Function

    ''' <summary>
    ''' 判断原时间X是否到达(年月日分秒)时间Y的时间
    ''' </summary>
    Public Function 已到达(x As Date, y As Date, Optional 比较范围到 As 时间比较精确度 = 时间比较精确度.秒) As Boolean
        Select Case 比较范围到
            Case 时间比较精确度.年
                ' Years are compared as plain integers, without building a Date.
                Return x.Year >= y.Year
            Case 时间比较精确度.月
                Return New Date(x.Year, x.Month, 1) >= New Date(y.Year, y.Month, 1)
            Case 时间比较精确度.日
                Return New Date(x.Year, x.Month, x.Day) >= New Date(y.Year, y.Month, y.Day)
            Case 时间比较精确度.时
                Return New Date(x.Year, x.Month, x.Day, x.Hour, 0, 0) >= New Date(y.Year, y.Month, y.Day, y.Hour, 0, 0)
            Case 时间比较精确度.分
                Return New Date(x.Year, x.Month, x.Day, x.Hour, x.Minute, 0) >= New Date(y.Year, y.Month, y.Day, y.Hour, y.Minute, 0)
            Case 时间比较精确度.秒
                ' If both values fall in the same second, the result is True even when x has fewer
                ' milliseconds.
                Return New Date(x.Year, x.Month, x.Day, x.Hour, x.Minute, x.Second) >= New Date(y.Year, y.Month, y.Day, y.Hour, y.Minute, y.Second)
            Case Else
                Return x.Date >= y.Date
        End Select
    End Function

End Module
End Namespace
