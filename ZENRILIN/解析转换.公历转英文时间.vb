Imports System.Globalization

Namespace ZENRILIN
Partial Public Class 解析转换
    Partial Public Class 数组输出

        ''' <summary>公历日期的英文写法，如 "Saturday, February 10, 2024" (公历转农历 无法换算时用)</summary>
        Private Shared Function 公历转英文时间(公历 As Date) As String
            ' The fixed en-US culture supplies the English day and month names, so the output
            ' ignores the machine's culture.
            Return 公历.ToString("dddd, MMMM d, yyyy", CultureInfo.GetCultureInfo("en-US"))
        End Function

    End Class
End Class
End Namespace
