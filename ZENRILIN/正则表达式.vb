Imports System.Text.RegularExpressions

Namespace ZENRILIN.ㄖ神__硬件

    ''' <summary>
    ''' 正则表达式: the text extraction behind the 神扩展 string extensions (神扩展/神扩展.文本提取与下载.vb).
    ''' Markers are taken literally; a marker that is not found gives "" (one value) or an empty array.
    ''' </summary>
    Public Module 正则表达式

        ''' <summary>
        ''' Both markers are escaped, so they match literally, and the lazy group 1 ends at the
        ''' first end marker: in "a[x]b[y]" with "[" and "]" the first match is "[x]", not
        ''' "[x]b[y]".
        ''' </summary>
        Private Function 中间模式(前导文本 As String, 结束文本 As String) As String
            Return Regex.Escape(前导文本) & "(.*?)" & Regex.Escape(结束文本)
        End Function

        ''' <summary>
        ''' Removal is skipped for Nothing or "" because String.Replace throws on those; when the
        ''' markers are kept, removal applies to them too.
        ''' </summary>
        Private Function 取结果(M As Match, 移除文本 As String, 保留前导和结束文本 As Boolean) As String
            Dim r = If(保留前导和结束文本, M.Value, M.Groups(1).Value)
            If Not String.IsNullOrEmpty(移除文本) Then r = r.Replace(移除文本, "")
            Return r
        End Function

        Public Function 提取中间文本(源文本 As String, 前导文本 As String, 结束文本 As String, Optional 移除文本 As String = "", Optional 保留前导和结束文本 As Boolean = False) As String
            ' Singleline lets the captured text span line breaks. Empty text between the markers
            ' also gives "", the same as no match.
            Dim M = Regex.Match(源文本, 中间模式(前导文本, 结束文本), RegexOptions.Singleline)
            Return If(M.Success, 取结果(M, 移除文本, 保留前导和结束文本), "")
        End Function

        Public Function 提取所有中间文本(源文本 As String, 前导文本 As String, 结束文本 As String, Optional 移除文本 As String = "", Optional 保留前导和结束文本 As Boolean = False) As String()
            ' Matches do not overlap and come left to right: "<a><b>" with "<" and ">" gives {"a",
            ' "b"}.
            Return (From M As Match In Regex.Matches(源文本, 中间模式(前导文本, 结束文本), RegexOptions.Singleline)
                    Select 取结果(M, 移除文本, 保留前导和结束文本)).ToArray()
        End Function

        ''' <summary>as above, leaving out every item that contains 排除包含文本</summary>
        Public Function 提取所有中间文本(源文本 As String, 前导文本 As String, 结束文本 As String, 排除包含文本 As String, Optional 移除文本 As String = "", Optional 保留前导和结束文本 As Boolean = False) As String()
            ' An empty 排除包含文本 is contained in every string, so it removes every item; the check
            ' sees the text after 移除文本 has been taken out.
            Return 提取所有中间文本(源文本, 前导文本, 结束文本, 移除文本, 保留前导和结束文本).Where(Function(s) Not s.Contains(排除包含文本)).ToArray()
        End Function

        Public Function 提取所有数值(源文本 As String) As Decimal()
            ' Invariant culture matches the "." the pattern requires as decimal point, so "-3.5"
            ' parses as -3.5 under any system locale.
            Return 提取所有数值2(源文本).Select(Function(s) Decimal.Parse(s, Globalization.CultureInfo.InvariantCulture)).ToArray()
        End Function

        Public Function 提取所有数值2(源文本 As String) As String()
            ' A dot needs a digit after it: "1.2.3" gives "1.2" and "3", and "x-5." gives "-5".
            Return (From M As Match In Regex.Matches(源文本, "-?\d+(\.\d+)?") Select M.Value).ToArray()
        End Function

        Public Function 提取所有英文单词2(源文本 As String) As String()
            Return (From M As Match In Regex.Matches(源文本, "[A-Za-z]+") Select M.Value).ToArray()
        End Function

        ''' <summary>
        ''' vbCrLf is listed first so a CR LF pair splits once, not into an extra empty line. A
        ''' matching line without 只提取指定字符串之后 still adds "": with "Name" and ":", the line " Name:
        ''' Bob " gives "Bob".
        ''' </summary>
        Public Function 提取指定字符串开头的所有行(源文本 As String, 指定开头 As String, Optional 只提取指定字符串之后 As String = "", Optional 移除每行头尾空格 As Boolean = True) As String()
            Dim r As New List(Of String)
            For Each 行 In 源文本.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
                Dim t = If(移除每行头尾空格, 行.Trim(), 行)
                If Not t.StartsWith(指定开头) Then Continue For
                If 只提取指定字符串之后 <> "" Then
                    Dim i = t.IndexOf(只提取指定字符串之后)
                    t = If(i < 0, "", t.Substring(i + 只提取指定字符串之后.Length))
                    If 移除每行头尾空格 Then t = t.Trim()
                End If
                r.Add(t)
            Next
            Return r.ToArray()
        End Function

        Public Function 提取指定字符串开头的行(源文本 As String, 指定开头 As String, Optional 只提取指定字符串之后 As String = "", Optional 移除每行头尾空格 As Boolean = True) As String
            ' FirstOrDefault returns Nothing, not "", when no line starts with 指定开头.
            Return 提取指定字符串开头的所有行(源文本, 指定开头, 只提取指定字符串之后, 移除每行头尾空格).FirstOrDefault()
        End Function

        ''' <summary>words (2+ letters, or 1 if 过滤单字 is False) found in at least 最小频度 of the texts</summary>
        Public Function 获取高频词(数据源 As String(), Optional 最小频度 As Single = 0.15, Optional 过滤单字 As Boolean = True) As String()
            ' The threshold is the text count times the ratio, rounded up: 10 texts at 0.15 need a
            ' word in at least 2 of them.
            Return 获取高频词2(数据源, CInt(Math.Ceiling(数据源.Length * 最小频度)), 过滤单字)
        End Function

        Public Function 获取高频词2(数据源 As String(), 最小出现次数 As Integer, Optional 过滤单字 As Boolean = True) As String()
            ' Distinct per text makes 次数 the number of texts holding a word, not its total uses;
            ' ties keep first-seen order.
            Return (From 文本 In 数据源
                    From 词 In Regex.Matches(文本, "\w+").Cast(Of Match)().Select(Function(m) m.Value).Distinct()
                    Where Not (过滤单字 AndAlso 词.Length < 2)
                    Group By 词 Into 次数 = Count()
                    Where 次数 >= 最小出现次数
                    Order By 次数 Descending
                    Select 词).ToArray()
        End Function

        Public Function 替换所有中间文本(源文本 As String, 前导文本 As String, 结束文本 As String, 替换为 As String, Optional 保留前后引导文本 As Boolean = True, Optional 忽略大小写 As Boolean = True) As String
            Dim 选项 = RegexOptions.Singleline Or If(忽略大小写, RegexOptions.IgnoreCase, RegexOptions.None)
            ' Kept markers are sliced from the match, so the source casing survives: with
            ' IgnoreCase, "<B>x</B>" and markers "<b>", "</b>" becomes "<B>y</B>" for 替换为 "y".
            Return Regex.Replace(源文本, 中间模式(前导文本, 结束文本),
                                 Function(M) If(保留前后引导文本, M.Value.Substring(0, 前导文本.Length) & 替换为 & M.Value.Substring(M.Value.Length - 结束文本.Length), 替换为), 选项)
        End Function

        Public Function 统计出现次数(要查找的字符串 As String, 要从中查找的字符串 As String, Optional 忽略大小写 As Boolean = True) As Integer
            ' The search text is matched literally and without overlap, so "aa" in "aaaa" counts
            ' 2.
            Return Regex.Matches(要从中查找的字符串, Regex.Escape(要查找的字符串), If(忽略大小写, RegexOptions.IgnoreCase, RegexOptions.None)).Count
        End Function

        ''' <summary>only A-Z, a-z, 0-9 and the characters of 顺带包含其他字符</summary>
        Public Function 匹配英文数字(字符串 As String, Optional 顺带包含其他字符 As Char() = Nothing, Optional 忽略大小写 As Boolean = True) As Boolean
            ' Regex.Escape leaves "]" and "-" alone, yet inside a character class they would close
            ' it or form a range.
            Dim 其他 = If(顺带包含其他字符 Is Nothing, "", Regex.Escape(New String(顺带包含其他字符)).Replace("]", "\]").Replace("-", "\-"))
            ' The "*" lets an empty string match; the class already lists both letter cases, so
            ' 忽略大小写 matters only for the added characters.
            Return Regex.IsMatch(字符串, "^[A-Za-z0-9" & 其他 & "]*$", If(忽略大小写, RegexOptions.IgnoreCase, RegexOptions.None))
        End Function

    End Module

End Namespace

Namespace ZENRILIN

    ''' <summary>字串提取: counts of a text (神扩展/神扩展.文本提取与下载.vb 字数和行数)</summary>
    Public Module 字串提取

        Public Function 字数和行数(字符串 As String, Optional 去除空格 As Boolean = True, Optional 去除空行 As Boolean = True) As 字数行数
            Dim 行 = 字符串.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            If 去除空行 Then 行 = 行.Where(Function(l) l.Trim() <> "").ToArray()
            ' Lines are joined with no separators, so line breaks never count: "a b", "", "c"
            ' gives 字数 3 and 行数 2 with both options on.
            Dim 字 = String.Concat(行)
            If 去除空格 Then 字 = String.Concat(字.Where(Function(c) Not Char.IsWhiteSpace(c)))
            Return New 字数行数 With {.字数 = 字.Length, .行数 = 行.Length}
        End Function

    End Module

End Namespace
