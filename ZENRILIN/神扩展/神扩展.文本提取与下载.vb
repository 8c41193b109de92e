' Extension methods for testing and extracting text, plus helpers that download a URL as text or
' bytes. Most text methods pass their arguments unchanged to the 正则表达式 helpers. 是纯英文, 移除标点符号 and
' 包含数字 instead inspect the characters themselves. Each download overload builds its own 网络.Http客户端
' and sets the encoding and user-agent flag. When request parameters are given, it appends them as
' a query string and returns Nothing instead of throwing on any failure. Calls share no state, so
' they need no particular order.
Imports ZENRILIN.ㄖ神__硬件
Imports ZENRILIN.字串提取

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展



#Region "文本_神扩展"
    ''' <summary>
    ''' 测试是否是纯英文 可选择是否将双字节符号转换为单字节
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function 是纯英文(S As String, Optional 宽字符转换为窄字符 As Boolean = False) As Boolean
        Dim bz As Boolean
        Dim str As String
        Dim max, i As Integer, Cr As String
        ' Only the 26 lowercase ASCII letters are accepted, so digits, spaces and punctuation all
        ' make the result False.
        Cr = "abcdefghijklmnopqrstuvwxyz"
        str = S

        If 宽字符转换为窄字符 Then  '如果将双字节字符转换为单字节字符，可以仍然判断为是
            ' Narrowing turns full-width letters such as "ＡＢ" into "AB", so they can pass the
            ' check below.
            str = StrConv(str, VbStrConv.Narrow)
        End If
        ' Lowercasing first lets uppercase letters match the lowercase-only set.
        str = LCase(str)

        ' For an empty string max is -1, the loop never runs and bz stays True, so "" counts as
        ' pure English.
        max = Len(str) - 1
        bz = True
        For i = 0 To max
            ' Checks one character at a time and stops at the first miss, e.g. "Ab1" fails on "1"
            ' after "a" and "b" pass.
            If Not Cr.Contains(str.Substring(i, 1)) Then
                bz = False
                Exit For
            End If
        Next
        Return bz
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function 移除标点符号(S As String) As String
        ' Keeps every character that Char.IsPunctuation rejects, so spaces and symbols such as "+"
        ' or "$" survive, e.g. "a,b! +c" becomes "ab +c". An empty string skips the loop and
        ' returns "".
        Dim r As New List(Of String)
        Dim b As Integer = S.Length - 1
        Dim i As Integer = 0
        While i <= b
            If Not Char.IsPunctuation(S(i)) Then
                r.Add(S(i).ToString)
            End If
            i += 1
        End While
        Return Join(r.ToArray, "")
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function 提取所有数值(源文本 As String) As Decimal()
        ' Returns the numbers as Decimal values, while 提取所有数值2 returns the matched number text as
        ' strings.
        Return 正则表达式.提取所有数值(源文本)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function 提取所有数值2(源文本 As String) As String()
        Return 正则表达式.提取所有数值2(源文本)
    End Function
    <Runtime.CompilerServices.Extension>
    Public Function 提取所有英文单词(源文本 As String, Optional 宽字符转换为窄字符 As Boolean = False) As String()
        Dim t As String
        t = 源文本
        ' Narrowing before matching lets full-width letters be found as ordinary English words.
        If 宽字符转换为窄字符 Then
            t = StrConv(t, VbStrConv.Narrow)
        End If
        Return 正则表达式.提取所有英文单词2(t)
    End Function
    '' <summary>
    '' 从一段文本中提取出开始标记和结束标记的中间文本
    '' 数据来源："欢级|您|99|次"
    '' 提取"|"和"|"中间的文本，返回"您"
    '' </summary>
    '' <param name="源文本"></param>
    '' <param name="前导文本"></param>
    '' <param name="结束文本"></param>
    '' <param name="移除文本"></param>
    '' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function 提取中间文本(源文本 As String, 前导文本 As String, 结束文本 As String,
                                Optional 移除文本 As String = "",
                      Optional 保留前导和结束文本 As Boolean = False) As String
        ' All options, including 移除文本 and whether the markers are kept, are applied by the helper,
        ' not here.
        Return 正则表达式.提取中间文本(源文本, 前导文本, 结束文本, 移除文本, 保留前导和结束文本)
    End Function

    ''' <summary>
    ''' 提取所有中间文本
    ''' </summary>
    ''' <param name="源文本"></param>
    ''' <param name="前导文本"></param>
    ''' <param name="结束文本"></param>
    ''' <param name="移除文本"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function 提取所有中间文本(源文本 As String, 前导文本 As String, 结束文本 As String, Optional 移除文本 As String = "", Optional 保留前导和结束文本 As Boolean = False) As String()
        ' Returns every marker-delimited piece rather than only the first one, which is what
        ' 提取中间文本 returns.
        Return 正则表达式.提取所有中间文本(源文本, 前导文本, 结束文本, 移除文本, 保留前导和结束文本)
    End Function

    ''' <summary>
    ''' 把提取的所有中间文本排除掉包含以下文本的项目
    ''' </summary>
    ''' <param name="源文本"></param>
    ''' <param name="前导文本"></param>
    ''' <param name="结束文本"></param>
    ''' <param name="排除包含文本"></param>
    ''' <param name="移除文本"></param>
    ''' <param name="保留前导和结束文本"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function 提取所有中间文本(源文本 As String, 前导文本 As String, 结束文本 As String, 排除包含文本 As String, Optional 移除文本 As String = "", Optional 保留前导和结束文本 As Boolean = False) As String()
        ' This overload also takes 排除包含文本, and the helper uses it to drop extracted items that
        ' contain that text.
        Return 正则表达式.提取所有中间文本(源文本, 前导文本, 结束文本, 排除包含文本, 移除文本, 保留前导和结束文本)
    End Function
    <Runtime.CompilerServices.Extension>
    Public Function 提取指定字符串开头的所有行(源文本 As String, 指定开头 As String, Optional 只提取指定字符串之后 As String = "",
                                    Optional 移除每行头尾空格 As Boolean = True) As String()
        ' By default each returned line is trimmed. A non-empty 只提取指定字符串之后 is handed to the helper
        ' to limit where lines are taken from.
        Return 正则表达式.提取指定字符串开头的所有行(源文本, 指定开头, 只提取指定字符串之后, 移除每行头尾空格)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function 提取指定字符串开头的行(源文本 As String, 指定开头 As String, Optional 只提取指定字符串之后 As String = "",
                                    Optional 移除每行头尾空格 As Boolean = True) As String
        ' Single-line form of the method above, returning one string instead of an array.
        Return 正则表达式.提取指定字符串开头的行(源文本, 指定开头, 只提取指定字符串之后, 移除每行头尾空格)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function 获取高频词(数据源 As String(), Optional 最小频度 As Single = 0.15, Optional 过滤单字 As Boolean = True) As String()
        ' The threshold is the Single 最小频度, default 0.15. 获取高频词2 below takes an Integer minimum
        ' occurrence count instead.
        Return 正则表达式.获取高频词(数据源, 最小频度, 过滤单字)
    End Function
    <Runtime.CompilerServices.Extension>
    Public Function 获取高频词2(数据源 As String(), 最小出现次数 As Integer, Optional 过滤单字 As Boolean = True) As String()
        Return 正则表达式.获取高频词2(数据源, 最小出现次数, 过滤单字)
    End Function
    ''' <summary>
    ''' 替换文本中一处或所有位置的文本，支持替换中间文本!
    ''' </summary>
    ''' <param name="源文本"></param>
    ''' <param name="前导文本"></param>
    ''' <param name="结束文本"></param>
    ''' <param name="替换为">替换的内容，留空则删除文本</param>
    ''' <param name="保留前后引导文本">默认True，如果为False则将前导文本和后导文本一起替换</param>
    ''' <param name="忽略大小写"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function 替换所有中间文本(源文本 As String, 前导文本 As String, 结束文本 As String, 替换为 As String,
                                    Optional 保留前后引导文本 As Boolean = True, Optional 忽略大小写 As Boolean = True) As String
        ' By default the markers are kept and matching ignores case. Passing an empty 替换为 deletes
        ' the text between the markers.
        Return 正则表达式.替换所有中间文本(源文本, 前导文本, 结束文本, 替换为, 保留前后引导文本, 忽略大小写)
    End Function


    '''' <summary>
    '''' 获取一个字符串在另一个字符串中出现的次数
    '''' </summary>
    '''' <param name="要查找的字符串">要查找的字符串</param>
    '''' <param name="要从中查找的字符串"></param>
    '''' <param name="忽略大小写"></param>
    '''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function 统计出现次数(要查找的字符串 As String, 要从中查找的字符串 As String, Optional 忽略大小写 As Boolean = True) As Integer
        ' The extended string is the text searched for and the argument is the text searched in,
        ' so "a".统计出现次数("banana") counts "a" inside "banana".
        Return 正则表达式.统计出现次数(要查找的字符串, 要从中查找的字符串, 忽略大小写)
    End Function

    ''' <summary>
    ''' 判断 字符串是否只包含数字和英文
    ''' </summary>
    ''' <param name="字符串"></param>
    ''' <param name="顺带包含其他字符">提供一组字符，如果字符串里面包含的字符属于这组字符中的，在判定是否符合要求时也会被顺带判定进去</param>
    ''' <param name="忽略大小写">默认为True，如果不填或者是False时，与字符串比较是区分大小写的</param>
    Public Function 只包含数字和英文(字符串 As String, Optional 顺带包含其他字符 As Char() = Nothing, Optional 忽略大小写 As Boolean = True) As Boolean
        ' Unlike its neighbours this is not an extension method, and it names the ㄖ神__硬件 namespace
        ' for 正则表达式 explicitly.
        Return ㄖ神__硬件.正则表达式.匹配英文数字(字符串, 顺带包含其他字符, 忽略大小写)
    End Function
    <Runtime.CompilerServices.Extension>
    Public Function 包含数字(ByVal 字符串 As String) As Boolean
        ' Char.IsDigit accepts any Unicode decimal digit, so a full-width "５" counts. An empty
        ' string returns False.
        Return 字符串.Any(Function(zf) Char.IsDigit(zf))
    End Function
    <Runtime.CompilerServices.Extension>
    Public Function 字数和行数(字符串 As String, Optional 去除空格 As Boolean = True, Optional 去除空行 As Boolean = True) As 字数行数
        ' Both cleanup options default to True before 字串提取 counts characters and lines.
        Return 字串提取.字数和行数(字符串, 去除空格, 去除空行)
    End Function
#End Region

#Region "下载上传"

    <Runtime.CompilerServices.Extension>
    Public Function 转字符串(字节数组 As Byte(), 编码 As String) As String
        Dim bm As System.Text.Encoding
        ' The name is trimmed and lowercased first, so " UTF-8 " and "utf-8" resolve to the same
        ' encoding.
        Dim b = Trim(LCase(编码))
        ' These two names both map to Encoding.Unicode. Any other name goes to
        ' Encoding.GetEncoding, which throws for an unknown name, and that exception is not caught
        ' here.
        If b = "unicode" OrElse b = "gb2312" Then
            bm = System.Text.Encoding.Unicode
        Else
            bm = System.Text.Encoding.GetEncoding(b)
        End If
        Return bm.GetString(字节数组)

    End Function
    <Runtime.CompilerServices.Extension>
    Public Function 转字符串(字节数组 As Byte(), 编码 As System.Text.Encoding) As String
        ' Uses the given Encoding object directly, with no name lookup.
        Return 编码.GetString(字节数组)
    End Function
    ''' <summary>
    ''' 从网址下载数据，请求参数可选
    ''' </summary>
    ''' <param name="Url"></param>
    ''' <param name="编码"></param>
    ''' <param name="读取超时">单位是毫秒</param>
    ''' <param name="参数">如果参数不为空，会自动将这些参数添加到请求参数中，参数放在url后面</param>
    ''' <returns></returns>
    <System.Runtime.CompilerServices.Extension>
    Public Function 从网址下载字符串(Url As String, 编码 As System.Text.Encoding, 读取超时 As Integer, 不使用UserAgent As Boolean,
                               ParamArray 参数 As 请求参数()) As String
        ' Any exception, whether from a bad URL, a timeout or a decoding error, makes this return
        ' Nothing, so callers must check for Nothing.
        Try
            Dim str As String
            Dim http As New 网络.Http客户端(读取超时)
            http.编码 = 编码
            http.不使用UserAgent = 不使用UserAgent
            Dim Ur As String = Url
            ' The parameters are joined by 拼接为字符串 and attached after a "?". Without parameters the
            ' URL is used as given.
            If 参数 IsNot Nothing AndAlso 参数.Length > 0 Then  '如果存在参数，
                Ur = String.Format("{0}?{1}", Url, 参数.拼接为字符串)
            End If
            str = http.下载文本(Ur)
            Return str
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    '返回值是被下载的页面
    <System.Runtime.CompilerServices.Extension>
    Public Function 从网址下载字符串(Url As String, 编码 As System.Text.Encoding, 读取超时 As Integer, ParamArray 参数 As 请求参数()) As String
        Try
            Dim str As String
            Dim http As New 网络.Http客户端(读取超时)
            http.编码 = 编码
            ' Differs from the overload above only in always setting 不使用UserAgent to True.
            http.不使用UserAgent = True
            Dim Ur As String = Url
            ' The empty branch leaves Ur equal to Url when there are no parameters.
            If 参数 Is Nothing OrElse 参数.Length = 0 Then
            Else
                Ur = String.Format("{0}?{1}", Url, 参数.拼接为字符串)
            End If
            str = http.下载文本(Ur)
            Return str
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function 从网址下载字符串(Url As String, ParamArray 参数 As 请求参数()) As String
        Try
            Dim str As String
            ' Uses the 十秒 constant as the timeout and UTF-8 as the encoding, with no way to change
            ' either.
            Dim http As New 网络.Http客户端(十秒)
            http.编码 = System.Text.Encoding.UTF8
            http.不使用UserAgent = True
            Dim Ur As String = Url
            If 参数 Is Nothing OrElse 参数.Length = 0 Then
            Else
                Ur = String.Format("{0}?{1}", Url, 参数.拼接为字符串)
            End If
            str = http.下载文本(Ur)
            Return str
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function 从网址下载字符串(Url As String, Optional 读取超时 As Integer = 十秒, Optional 不使用UserAgent As Boolean = False) As String
        Try
            Dim str As String
            Dim http As New 网络.Http客户端(读取超时)
            http.不使用UserAgent = 不使用UserAgent
            ' Asks the server for gzip or deflate compression. No encoding is set, so the text is
            ' decoded with the client's default and any decompression is up to 下载文本.
            http.Headers.Add("Accept-Encoding", "gzip, deflate")

            str = http.下载文本(Url)
            Return str
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function 从网址下载字符串(Url As String, 编码 As System.Text.Encoding, Optional 读取超时 As Integer = 十秒, Optional 不使用UserAgent As Boolean = False) As String
        Try
            Dim str As String
            Dim http As New 网络.Http客户端(读取超时)
            http.编码 = 编码
            http.不使用UserAgent = 不使用UserAgent
            ' Same as the overload above but sets the encoding and sends no Accept-Encoding
            ' header.
            str = http.下载文本(Url)
            Return str
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function 从网址下载字节数组(Url As String, 编码 As System.Text.Encoding, 读取超时 As Integer, 不使用UserAgent As Boolean,
                               ParamArray 参数 As 请求参数()) As Byte()
        Try
            Dim str As Byte()
            Dim http As New 网络.Http客户端(读取超时)
            http.编码 = 编码
            http.不使用UserAgent = 不使用UserAgent
            Dim Ur As String = Url
            If 参数 Is Nothing OrElse 参数.Length = 0 Then
            Else
                Ur = String.Format("{0}?{1}", Url, 参数.拼接为字符串)
            End If
            ' 下载数据 returns the raw bytes; the 编码 set above does not decode them in this method.
            str = http.下载数据(Ur)
            Return str
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function 从网址下载字节数组(Url As String, 编码 As System.Text.Encoding, 读取超时 As Integer,
                               ParamArray 参数 As 请求参数()) As Byte()
        Try
            Dim str() As Byte
            Dim http As New 网络.Http客户端(读取超时)
            http.编码 = 编码
            ' Same as the overload above except the user-agent flag is always True.
            http.不使用UserAgent = True
            Dim Ur As String = Url
            If 参数 Is Nothing OrElse 参数.Length = 0 Then
            Else
                Ur = String.Format("{0}?{1}", Url, 参数.拼接为字符串)
            End If
            str = http.下载数据(Ur)
            Return str
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

#End Region

End Module

End Namespace
