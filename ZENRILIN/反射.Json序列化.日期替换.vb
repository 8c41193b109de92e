Imports System.Text.RegularExpressions

Namespace ZENRILIN
Partial Public Class 反射

    ''' <summary>
    ''' Date rewriting of 反射.Json序列化.序列化 (反射.vb): the matches of the serializer's date text and the
    ''' replacement of each by a plain date.
    ''' </summary>
    Partial Public Class Json序列化

        ''' <summary>源文本中每个匹配的 组名称 组的值 (忽略大小写为 True 时不分大小写)；移除文本 从每个值中删去</summary>
        Private Shared Function RegexMatches(源文本 As String, 模式 As String, 组名称 As String, 移除文本 As String, 忽略大小写 As Boolean) As List(Of String)
            Dim 选项 = If(忽略大小写, RegexOptions.IgnoreCase, RegexOptions.None)
            Return (From M As Match In Regex.Matches(源文本, 模式, 选项)
                    Select If(移除文本 = "", M.Groups(组名称).Value, M.Groups(组名称).Value.Replace(移除文本, ""))).ToList()
        End Function

        Partial Friend NotInheritable Class ParseOptions(Of T0 As Class)
            ''' <summary>
            ''' 把 Key 中的 \/Date(毫秒)\/ 换成本地时间 "yyyy-MM-dd HH:mm:ss"，IsActive 为 True 时带 ".fff"
            ''' </summary>
            Friend Sub 替换日期(毫秒 As String)
                Dim 时间 = New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddMilliseconds(CLng(毫秒)).ToLocalTime()
                Key = Key.Replace("\/Date(" & 毫秒 & ")\/", 时间.ToString(If(IsActive, "yyyy-MM-dd HH:mm:ss.fff", "yyyy-MM-dd HH:mm:ss")))
            End Sub
        End Class

    End Class

End Class
End Namespace
