Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' The date as year, month, day, hour, minute, second ("yyyyMMddHHmmss"); with 使用分割符 as
    ''' "yyyy-MM-dd HH:mm:ss" with the given separators, with 包含毫秒 followed by ".fff".
    ''' </summary>
    <Extension>
    Public Function ToYyyyMMddHHmmssString(Dt As Date, Optional 使用分割符 As Boolean = False, Optional 包含毫秒 As Boolean = False, Optional 日期分割符 As Char = "-"c, Optional 时间分割符 As Char = ":"c) As String
        Dim 格式 As String = If(使用分割符, $"yyyy'{日期分割符}'MM'{日期分割符}'dd HH'{时间分割符}'mm'{时间分割符}'ss", "yyyyMMddHHmmss")
        If 包含毫秒 Then 格式 &= If(使用分割符, ".fff", "fff")
        Return Dt.ToString(格式, Globalization.CultureInfo.InvariantCulture)
    End Function

End Module
End Namespace
