' Gathers string helpers for removing and replacing text, splitting it and walking its lines, plus
' a few machine-information helpers and a mail-sending wrapper. The single-string 替换 and the
' single-string 分割 both scan with an index and compare a window as long as the target at each
' position: a match emits a result and jumps past the target, and a miss copies one character. The
' array overloads of 删除 and 替换 apply their single-target versions one after another, so each pass
' sees the output of the previous one. Every 遍历所有行 variant normalizes line breaks the same way
' before splitting and calling the supplied delegate.
Imports System.Runtime.CompilerServices

Imports ZENRILIN.神邮件
Imports ZENRILIN.神线程

Namespace ZENRILIN.神扩展

    ''' <summary> 神扩展 </summary>
    Partial Public Module 神扩展

#Region "字符串"

        ''' <summary>
        ''' [神扩展]
        ''' 删除
        ''' </summary>
        ''' <param name="S"></param>
        ''' <param name="要删除的字符串"></param>
        ''' <returns></returns>
        <Extension>
        Public Function 删除(S As String, 要删除的字符串 As String) As String
            ' Plain ordinal removal of every occurrence of the target.
            Return S.Replace(要删除的字符串, "")
        End Function

        ''' <summary>
        ''' [神扩展]
        ''' 删除
        ''' </summary>
        ''' <param name="S"></param>
        ''' <param name="要删除的字符串"></param>
        ''' <returns></returns>
        <Extension>
        Public Function 删除(S As String, 要删除的字符串 As String()) As String
            Dim a = S
            Dim f = 要删除的字符串
            ' Targets are removed in array order, and later targets act on the text left by
            ' earlier ones. With "aabb", removing "ab" then "b" gives "a", while removing "b" then
            ' "ab" gives "aa".
            Dim index = 0
            Do While index < f.Length
                Dim 值 = f(index)
                a = a.Replace(值, "")
                index += 1
            Loop
            Return a
        End Function

        ''' <summary>
        ''' [神扩展]获取QQ昵称
        ''' </summary>
        ''' <param name="S"></param>
        ''' <returns></returns>
        <Extension>
        Public Function 获取QQ昵称(S As String) As String
            ' The same marker is passed as both the start and the end boundary, so the result is
            ' whatever 提取中间文本 finds between two consecutive occurrences of that marker.
            Return S.提取中间文本(用作标记文本.回车 & 用作标记文本.神道分割符, 用作标记文本.回车 & 用作标记文本.神道分割符)
        End Function

        ''' <summary>
        ''' [神扩展]替换字符
        ''' </summary>
        ''' <param name="原始字符串"></param>
        ''' <param name="要替换的内容"></param>
        ''' <param name="替换为"></param>
        ''' <param name="忽略大小写"></param>
        ''' <returns></returns>
        <Extension>
        Public Function 替换(原始字符串 As String, 要替换的内容 As String, 替换为 As String, Optional 忽略大小写 As Boolean = True) As String
            If 原始字符串 Is Nothing Then
                Return Nothing
            End If
            ' A case-sensitive request is simply delegated to String.Replace.
            If Not 忽略大小写 Then
                Return 原始字符串.Replace(要替换的内容, 替换为)
            End If
            Dim 值 = 要替换的内容.Length
            ' Matching is done on lowercased copies, but unmatched characters are copied from the
            ' original string, so their case is preserved.
            Dim A = 原始字符串.ToLower
            Dim 目标 = 要替换的内容.ToLower
            Dim List As New List(Of String)
            Dim a_2 = A.Length - 1
            Dim index = 0
            Do While index <= a_2
                ' While a full target-length window still fits, it is compared against the target.
                ' Once it no longer fits, the remaining tail cannot match, so it is copied whole
                ' and the scan stops.
                If (index + 值) <= A.Length Then
                    If A.Substring(index, 值) <> 目标 Then
                        List.Add(原始字符串.Substring(index, 1))
                    Else
                        List.Add(替换为)
                        ' Adding 值 - 1 here plus the + 1 below skips the whole match. Example: for
                        ' "Hello hello" with "HELLO" → "X", the match at 0 moves the index to 5,
                        ' the space is copied, and the match at 6 ends the scan, giving "X X".
                        index += 值 - 1
                    End If
                Else
                    List.Add(原始字符串.Substring(index))
                    Exit Do
                End If
                index += 1
            Loop
            Return List.合并成字符串("")
        End Function

        ''' <summary>
        ''' [神扩展]替换字符
        ''' </summary>
        ''' <param name="原始字符串"></param>
        ''' <param name="要替换的内容"></param>
        ''' <param name="替换为"></param>
        ''' <param name="忽略大小写"></param>
        ''' <returns></returns>
        <Extension>
        Public Function 替换(原始字符串 As String, 要替换的内容 As String(), 替换为 As String, Optional 忽略大小写 As Boolean = True) As String
            Dim 备份 As String
            If 原始字符串 Is Nothing Then
                备份 = Nothing
            Else
                ' Each target is replaced in turn through the single-string 替换 with the same case
                ' setting, so a later target can match text produced by an earlier replacement.
                Dim 神文本 = 原始字符串
                Dim 目标 = 要替换的内容
                Dim index = 0
                Do While index < 目标.Length
                    Dim 当前替换值 = 目标(index)
                    神文本 = 神文本.替换(当前替换值, 替换为, 忽略大小写)
                    index += 1
                Loop
                备份 = 神文本
            End If
            Return 备份
        End Function

#End Region

#Region "本机"

        ''' <summary>
        ''' [神扩展]获取本机公网IP
        ''' </summary>
        ''' <returns></returns>
        Public Function 本机外网IP() As String
            ' Returns the result of 网络.神网络.取内容 with 用作标记文本.神道分割符 appended.
            Return 网络.神网络.取内容 & 用作标记文本.神道分割符
        End Function

        ''' <summary>
        ''' [神扩展]获取本机内网IP
        ''' </summary>
        ''' <returns></returns>
        Public Function 本机内网IP() As String
            ' Resolves the addresses registered for this machine's name through DNS, then hands
            ' the whole address array to CstrV to turn it into one string.
            Return CstrV(Net.Dns.GetHostAddresses(Environment.MachineName))
        End Function

        ''' <summary>
        ''' [神扩展]获取本机所有内网的IP地址
        ''' </summary>
        Public Function 本机所有内网IP() As String()
            Return 取本机所有IP()
        End Function

#End Region

#Region "编历行数据"

        ''' <summary>
        ''' [神扩展]遍历所有行
        ''' </summary>
        ''' <param name="S"></param>
        ''' <param name="执行过程"></param>
        ''' <param name="忽略空白行"></param>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:请不要将文本作为本地化参数传递", MessageId:="遍历所有行(System.String,System.Action(Of System.String),System.Boolean)")>
        <Extension>
        Public Sub 遍历所有行(S As String, 执行过程 As Action(Of String), Optional 忽略空白行 As Boolean = False)
            ' CRLF is collapsed to CR so that CR alone is the split character. A lone LF is not
            ' treated as a line break and stays inside its line.
            Dim 神文本 = S.Replace(vbCrLf, vbCr)
            If 忽略空白行 = True Then
                ' Repeats until no doubled CR remains, which collapses runs of breaks. For
                ' example, "a\r\n\r\nb" becomes "a\rb" and yields "a" and "b". A leading or
                ' trailing break still yields an empty first or last item, and lines that hold
                ' only spaces are kept.
                Do Until 神文本.Contains(vbCr & vbCr) = False
                    神文本 = 神文本.Replace(vbCr & vbCr, vbCr)
                Loop
            End If

            ' Text with no CR yields a single item, and an empty string yields one empty line.
            Dim 遍历项 = 神文本.Split(ControlChars.Cr)
            Dim 数量 = 遍历项.Length - 1
            For index = 0 To 数量
                执行过程.Invoke(遍历项(index))
            Next
        End Sub

        ''' <summary>
        ''' [神扩展]遍历所有行
        ''' </summary>
        ''' <param name="S"></param>
        ''' <param name="执行过程"></param>
        ''' <param name="忽略空白行"></param>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:请不要将文本作为本地化参数传递", MessageId:="遍历所有行(System.String,System.Func(Of System.String,System.Boolean),System.Boolean)")>
        <Extension>
        Public Sub 遍历所有行(S As String, 执行过程 As Func(Of String, Boolean), Optional 忽略空白行 As Boolean = False)
            Dim 神文本 = S.Replace(vbCrLf, vbCr)
            If 忽略空白行 = True Then
                Do Until 神文本.Contains(vbCr & vbCr) = False
                    神文本 = 神文本.Replace(vbCr & vbCr, vbCr)
                Loop
            End If

            Dim 遍历项 = 神文本.Split(ControlChars.Cr)
            Dim 数量 = 遍历项.Length - 1
            For index = 0 To 数量
                ' With this Func overload, returning True from the callback stops the walk early.
                If 执行过程.Invoke(遍历项(index)) = True Then
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>
        ''' [神扩展]遍历所有行
        ''' </summary>
        ''' <param name="S"></param>
        ''' <param name="执行过程"></param>
        ''' <param name="忽略空白行"></param>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:请不要将文本作为本地化参数传递", MessageId:="遍历所有行(System.String,System.Action(Of System.String,System.Int32),System.Boolean)")>
        <Extension>
        Public Sub 遍历所有行(S As String, 执行过程 As Action(Of String, Integer), Optional 忽略空白行 As Boolean = False)
            Dim 神文本 = S.Replace(vbCrLf, vbCr)
            If 忽略空白行 = True Then
                Do Until 神文本.Contains(vbCr & vbCr) = False
                    神文本 = 神文本.Replace(vbCr & vbCr, vbCr)
                Loop
            End If

            Dim 遍历项 = 神文本.Split(ControlChars.Cr)
            ' The index passed to the callback counts lines after any blank-line collapsing, not
            ' lines in the original text.
            Dim 到_几 = 遍历项.Length - 1
            For index = 0 To 到_几
                执行过程.Invoke(遍历项(index), index)
            Next
        End Sub

        ''' <summary>
        ''' [神扩展]遍历所有行
        ''' </summary>
        ''' <param name="S"></param>
        ''' <param name="执行过程"></param>
        ''' <param name="忽略空白行"></param>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:请不要将文本作为本地化参数传递", MessageId:="遍历所有行(System.String,System.Func(Of System.String,System.Int32,System.Boolean),System.Boolean)")>
        <Extension>
        Public Sub 遍历所有行(S As String, 执行过程 As Func(Of String, Integer, Boolean), Optional 忽略空白行 As Boolean = False)
            Dim 神文本 = S.Replace(vbCrLf, vbCr)
            If 忽略空白行 = True Then
                Do Until 神文本.Contains(vbCr & vbCr) = False
                    神文本 = 神文本.Replace(vbCr & vbCr, vbCr)
                Loop
            End If

            Dim 遍历项 = 神文本.Split(ControlChars.Cr)
            Dim 到_几 = 遍历项.Length - 1
            For index = 0 To 到_几
                ' Returning True stops the walk, as in the other Func overloads of 遍历所有行.
                If 执行过程.Invoke(遍历项(index), index) = True Then
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>
        ''' [神扩展]遍历所有行_高速无序
        ''' </summary>
        ''' <param name="S"></param>
        ''' <param name="执行过程"></param>
        ''' <param name="忽略空白行"></param>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:请不要将文本作为本地化参数传递", MessageId:="遍历所有行_高速无序(System.String,System.Action(Of System.String),System.Boolean)")>
        <Extension>
        Public Sub 遍历所有行_高速无序(S As String, 执行过程 As Action(Of String), Optional 忽略空白行 As Boolean = False)
            Dim 神文本 = S.Replace(vbCrLf, vbCr)
            If 忽略空白行 = True Then
                Do Until 神文本.Contains(vbCr & vbCr) = False
                    神文本 = 神文本.Replace(vbCr & vbCr, vbCr)
                Loop
            End If

            Dim 遍历项 = 神文本.Split(ControlChars.Cr)
            Dim 遍历项_Length = 遍历项.Length
            ' The loop calls the action in index order on the calling thread, line by line.
            For i = 0 To 遍历项_Length - 1
                Dim v = 遍历项(i)
                执行过程.Invoke(v)
            Next
        End Sub

        ''' <summary>
        ''' [神扩展]遍历所有行_高速无序
        ''' </summary>
        ''' <param name="S"></param>
        ''' <param name="执行过程"></param>
        ''' <param name="忽略空白行"></param>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:请不要将文本作为本地化参数传递", MessageId:="遍历所有行_高速无序(System.String,System.Func(Of System.String,System.Boolean),System.Boolean)")>
        <Extension>
        Public Sub 遍历所有行_高速无序(S As String, 执行过程 As Func(Of String, Boolean), Optional 忽略空白行 As Boolean = False)
            Dim 神文本 = S.Replace(vbCrLf, vbCr)
            If 忽略空白行 = True Then
                Do Until 神文本.Contains(vbCr & vbCr) = False
                    神文本 = 神文本.Replace(vbCr & vbCr, vbCr)
                Loop
            End If

            Dim 遍历项 = 神文本.Split(ControlChars.Cr)
            Dim 遍历项_Length = 遍历项.Length
            For i = 0 To (遍历项_Length - 1)
                Dim v = 遍历项(i)
                ' Unlike the 遍历所有行 Func overloads, this one continues while the callback returns
                ' True and stops on the first False.
                If 执行过程.Invoke(v) = False Then
                    Exit Sub
                End If
            Next
        End Sub

#End Region


#Region "分割"

        ''' <summary>
        ''' [扩展]分割字符串
        ''' </summary>
        ''' <param name="S"></param>
        ''' <param name="分割符"></param>
        ''' <returns></returns>
        <Extension>
        Public Function 分割(S As String, Optional 分割符 As String = ",", Optional 忽略大小写 As Boolean = True) As String()
            Dim List = New List(Of String)
            Dim 记录区 = New List(Of String)
            ' Both lengths are captured once. The scan below compares a window as long as the
            ' separator at each index, in the same way 替换 does.
            Dim 分割符_length As Integer = 分割符.Length
            Dim 文本_length As Integer = S.Length
            Dim 末位 As Integer = S.Length - 1
            Dim index As Integer = 0

            Do While index <= 末位
                If (index + 分割符_length) <= 文本_length Then
                    If 忽略大小写 Then
                        ' The case-insensitive path lowercases the window and the separator on
                        ' every comparison. Characters collected into 记录区 keep their original
                        ' case.
                        If S.Substring(index, 分割符_length).ToLower <> 分割符.ToLower Then
                            记录区.Add(S.Substring(index, 1))
                        Else
                            List.Add(记录区.合并成字符串(""))
                            记录区.Clear()
                            ' Adding the separator length minus one, plus the + 1 below, resumes
                            ' right after the separator. Example: "a,b" with "," stores "a" at
                            ' index 1, then index 2 collects "b", and the final flush adds it,
                            ' giving ["a","b"].
                            index += 分割符_length - 1
                        End If
                    Else
                        If S.Substring(index, 分割符_length) <> 分割符 Then
                            记录区.Add(S.Substring(index, 1))
                        Else
                            List.Add(记录区.合并成字符串(""))
                            记录区.Clear()
                            index += 分割符_length - 1
                        End If
                    End If
                Else
                    记录区.Add(S.Substring(index))
                    ' The tail is shorter than the separator, so it cannot contain a match and is
                    ' kept as part of the last piece.
                    Exit Do
                End If
                index += 1
            Loop
            ' A piece is only flushed if it has content. As a result, a trailing separator
            ' produces no empty last element, while a leading or doubled separator does produce
            ' empty elements, and an empty input gives an empty array.
            If 记录区.Count <> 0 Then
                List.Add(记录区.合并成字符串(""))
            End If
            Return 数组(List)
        End Function

#End Region

        ''' <summary>
        ''' [神扩展]分割文本
        ''' </summary>
        ''' <param name="S"></param>
        ''' <param name="分割符"></param>
        ''' <returns></returns>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1303:请不要将文本作为本地化参数传递", MessageId:="分割(System.String,System.String()),System.Boolean")>
        <Extension>
        Public Function 分割(S As String, 分割符 As String(), Optional 忽略大小写 As Boolean = True) As String()
            ' State for the split: the input text, the case setting and an empty result list that
            ' CollectMatches fills.
            Dim o As New SplitState With {
                .Pattern = S,
                .IgnoreCase = 忽略大小写,
                .Lines = New List(Of String)
            }
            分割符.遍历(New Action(Of String)(AddressOf o.CollectMatches))
            ' CollectMatches is invoked once for each separator through 遍历, and whatever it has
            ' put into Lines is returned as an array.
            Return 数组(o.Lines)
        End Function

        ''' <summary>
        ''' [神扩展]获取当前计算机名称
        ''' </summary>
        ''' <returns></returns>
        Public Function 当前计算机名称() As String
            Return Environment.MachineName
        End Function

        ''' <summary>
        ''' [神扩展]发送电子邮件
        ''' </summary>
        ''' <param name="S"></param>
        ''' <param name="发件人邮箱"></param>
        ''' <param name="发件人邮箱密码"></param>
        ''' <param name="收件人邮箱"></param>
        ''' <param name="邮件主题内容"></param>
        ''' <param name="邮箱需要验证"></param>
        ''' <returns></returns>
        <Extension>
        Public Function 发送电子邮件(S As String, 发件人邮箱 As String, 发件人邮箱密码 As String, 收件人邮箱 As String, Optional 邮件主题内容 As String = "", Optional 邮箱需要验证 As Boolean = True) As Boolean
            ' Both addresses are checked up front, and a missing one throws before any mail object
            ' is built.
            If String.IsNullOrEmpty(发件人邮箱) Then Throw New Exception("发件人邮箱不能为空")

            If String.IsNullOrEmpty(收件人邮箱) Then Throw New Exception("收件人邮箱不能为空")

            '创建邮件
            Dim 主题 As String = 邮件主题内容
            ' A missing or blank subject falls back to the body, cut to its first 10 characters.
            ' For example, "Hello, world!" becomes "Hello, wor", and a body of 10 characters or
            ' fewer is used whole.
            If 主题 Is Nothing OrElse 主题.Trim.Length = 0 Then
                If S.Length > 10 Then
                    主题 = S.Substring(0, 10)
                Else
                    主题 = S
                End If
            End If

            '创建一个新的邮件
            Dim Email As New 网络.邮件信息
            ' The body is always sent as HTML, with the UTF8 encoding taken from 用作标记文本.
            Email.使用HTML模式 = True
            Email.内容 = S
            Email.主题 = 主题
            Email.编码 = 用作标记文本.UTF8

            ' Server credentials stay Nothing unless authentication is requested, and 发送邮箱
            ' receives that Nothing as is.
            Dim EmailServerInfo As 网络.邮件服务器验证信息 = Nothing
            If 邮箱需要验证 Then
                EmailServerInfo = New 网络.邮件服务器验证信息
                EmailServerInfo.使用SSL安全连接 = True
                EmailServerInfo.密码 = 发件人邮箱密码
                ' The user name is the part of the sender address before the first 用作标记文本.XAT_AT.
                ' If that marker is absent, IndexOf returns -1 and Substring throws.
                EmailServerInfo.用户名 = 发件人邮箱.Substring(0, 发件人邮箱.IndexOf(用作标记文本.XAT_AT))
            End If

            '发送邮件
            Return 神邮件.发送邮箱(发件人邮箱, 发件人邮箱密码, 收件人邮箱, Email, EmailServerInfo) = 1
        End Function


    End Module


End Namespace
