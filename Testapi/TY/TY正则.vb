Imports System.Text.RegularExpressions

Namespace TY
Public Module TYZZ正则
    ''' <summary>
    ''' 依照 正则表达式拆分一段字符串
    ''' </summary>
    ''' <param name="源字符串">执行拆分操作的字符串</param>
    ''' <param name="模式字符串">正则表达式</param>
    ''' <param name="选项">可选的，正则匹配选项</param>
    ''' <returns>返回 拆分完毕后的 由每个子元素所构成的文本数组.</returns>
    Public Function 分割(源字符串 As String, 模式字符串 As String, Optional 选项 As RegexOptions = RegexOptions.None) As String()
        ' An invalid pattern throws ArgumentException here, and text captured by groups in the
        ' pattern is also returned in the array.
        Dim 正则 As New Regex(模式字符串, 选项)
        Return 正则.Split(源字符串)
    End Function

    ''' <summary>
    ''' 依照 正则表达式 替换原字符串中的若干字符
    ''' </summary>
    ''' <param name="源字符串">将被替换的字符串</param>
    ''' <param name="模式字符串">正则表达式</param>
    ''' <param name="替换为">分配替换以后的内容</param>
    ''' <param name="选项">可选的，正则匹配选项</param>
    ''' <returns>替换指定内容之后的 字符串。源字符串参数本身不会被改变.</returns>
    Public Function 替换(源字符串 As String, 模式字符串 As String, 替换为 As String, Optional 选项 As RegexOptions = RegexOptions.None) As String
        ' $1, ${name} and $$ in the replacement are substitutions, so a literal dollar sign needs
        ' $$.
        Dim 正则 As New Regex(模式字符串, 选项)
        Return 正则.Replace(源字符串, 替换为)
    End Function

    ''' <summary>
    ''' 在源字符串中，依据正则表达式查找所有复合条件的字符串
    ''' </summary>
    ''' <param name="源字符串">将被检索的字符串</param>
    ''' <param name="模式字符串">正则表达式</param>
    ''' <param name="选项">可选的，正则匹配选项</param>
    ''' <returns>返回 检出的所有字符串。如果找到的不止一个，将返回多个值。如果没有找到，将返回一个空集合.</returns>
    Public Function 查找(源字符串 As String, 模式字符串 As String, Optional 选项 As RegexOptions = RegexOptions.None) As String()
        Dim 正则 As New Regex(模式字符串, 选项)
        Dim 结果 As MatchCollection = 正则.Matches(源字符串)
        Dim 文本集合 As New List(Of String)()

        ' Zero-length matches add empty strings, and no match gives a zero-length array.
        For Each 子 As Match In 结果
            文本集合.Add(子.Value)
        Next

        Return 文本集合.ToArray()
    End Function

    ''' <summary>
    ''' 检验源字符串中是否存在符合正则表达式的内容
    ''' </summary>
    ''' <param name="源字符串">将被检验的字符串</param>
    ''' <param name="模式字符串">正则表达式</param>
    ''' <param name="选项">可选的，正则匹配选项</param>
    ''' <returns>找到符合条件的内容时返回 True，否则返回 False.</returns>
    Public Function 验证(源字符串 As String, 模式字符串 As String, Optional 选项 As RegexOptions = RegexOptions.None) As Boolean
        Dim 正则 As New Regex(模式字符串, 选项)
        ' Any match anywhere returns True; anchor the pattern with ^ and $ to check the whole
        ' string.
        Return 正则.IsMatch(源字符串)
    End Function

End Module
End Namespace
