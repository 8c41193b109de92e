' Extension methods for strings and byte arrays. They cover online translation over HTTP, email
' and IPv4 shape checks, URL encoding wrappers, string reversal, file saving that creates the
' parent folder first, and digit-only checks. Conversion to bytes is handed to 打印机.字符串转字节. The
' methods share no state and can be called in any order.
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Net
Imports System.Web

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

#Region "翻译文字"
    <Extension()>
    Public Function 联网翻译为(S As String, 翻译方向 As 翻译语言) As String
        Try
            ' The language is found by parsing the numeric value of 翻译方向 as a Trs member, so the
            ' query uses the name of the Trs member with that same number. An empty reply, a reply
            ' without "code":200, or any exception gives back the input unchanged.
            Using WC As New WebClient
                WC.Proxy = Nothing
                Dim Tres = WC.DownloadString(String.Format("https://translate.example/?to={0}&q={1}", CStr([Enum].Parse(GetType(Trs), CStr(CInt(翻译方向)))), HttpUtility.UrlEncode(S)))
                If Tres IsNot Nothing AndAlso (Len(Trim(Tres)) <> 0) AndAlso (Tres.Contains("""code"":200")) Then
                    ' Two extraction steps take the text after result"," up to the next ",", then
                    ' the text inside the square brackets.
                    Return Tres.提取中间文本("result"",""", """,""").提取中间文本("[", "]")
                Else
                    Return S
                End If
            End Using
        Catch ex As Exception
            Return S
        End Try
    End Function


#End Region

    <Extension()>
    Public Function 为空(S As String) As Boolean
        Return S Is Nothing
    End Function

    <Extension()>
    Public Function 小写(S As String) As String
        Return LCase(S)
    End Function

    <Extension()>
    Public Function 大写(S As String) As String
        Return UCase(S)
    End Function

    <Extension()>
    Public Function 是电子邮箱格式(S As String) As Boolean
        ' Exactly one @ must be present. For Nothing or an empty string the count is 0, so the
        ' result is False.
        If (Len(S) - Len(Replace(S, "@", ""))) = 1 Then
            '电子邮箱的本地部分可使用的字元包括
            '大小写英文字母（A-Z，a-z）
            '数字（0-9）
            '特殊字元：!，#，$，%，&，'，*，+，-，/，=，?，^，_，`，{，|，}，~ 
            '结尾有+86或者 +12等会认为是 不正确 所以不允许 
            Return Regex.IsMatch(S, "^[0-9a-zA-Z\._]+@[0-9a-zA-Z\-]+\.[a-zA-Z0-9\-.]+$")
        Else
            Return False
        End If
    End Function

    <Extension()>
    Public Function 是IP地址格式(S As String) As Boolean
        Return S IsNot Nothing AndAlso Regex.IsMatch(S, "^\d{1,3}\.\d{1,3}\.\d{1,3}\.\d{1,3}$")
    End Function

#Region "转编码"
    <Extension()>
    Public Function Url编码(S As String, 编码 As Encoding) As String
        Return HttpUtility.UrlEncode(S, 编码)
    End Function
    <Extension()>
    Public Function Url编码(S As String) As String
        Return HttpUtility.UrlEncode(S)
    End Function


    <Extension()>
    Public Function Url解码(S As String, 编码 As Encoding) As String
        Return HttpUtility.UrlDecode(S, 编码)
    End Function

    <Extension()>
    Public Function Url解码(S As String) As String
        Return HttpUtility.UrlDecode(S)
    End Function
#End Region

    <Extension()>
    Public Function 反转字符串(S As String) As String
        Return StrReverse(S)
    End Function

    <Extension()>
    Public Function 转16进制数组(S As String) As Byte()
        Return 打印机.字符串转字节(S)
    End Function

    <Extension()>
    Public Function 保存到文件(S As String, 文件路径 As String, 编码 As Encoding) As Boolean
        Try
            ' The folder part is everything before the last backslash. A path with no backslash is
            ' written as given, with no folder created.
            If 文件路径.Contains("\") Then
                If Not IO.Directory.Exists(文件路径.Substring(0, 文件路径.LastIndexOf("\"))) Then
                    IO.Directory.CreateDirectory(文件路径.Substring(0, 文件路径.LastIndexOf("\")))
                End If
            End If
            ' With an explicit encoding the file is overwritten. Any IO exception is turned into
            ' False.
            IO.File.WriteAllText(文件路径, S, 编码)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    <Extension()>
    Public Function 保存到文件(Bts() As Byte, 文件路径 As String) As Boolean
        Try
            If 文件路径.Contains("\") Then
                If Not IO.Directory.Exists(文件路径.Substring(0, 文件路径.LastIndexOf("\"))) Then
                    IO.Directory.CreateDirectory(文件路径.Substring(0, 文件路径.LastIndexOf("\")))
                End If
            End If
            ' Overwrites any existing file with the bytes.
            IO.File.WriteAllBytes(文件路径, Bts)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    <Extension()>
    Public Function 保存到文件(S As String, 文件路径 As String) As Boolean
        Try
            If 文件路径.Contains("\") Then
                If Not IO.Directory.Exists(文件路径.Substring(0, 文件路径.LastIndexOf("\"))) Then
                    IO.Directory.CreateDirectory(文件路径.Substring(0, 文件路径.LastIndexOf("\")))
                End If
            End If
            ' Unlike the overload with an encoding, this one appends to an existing file rather
            ' than replacing it.
            IO.File.AppendAllText(文件路径, S)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    <Extension()>
    Public Function 是数字和小数点(S As String, Optional 宽字符转换为窄字符 As Boolean = False) As Boolean
        Dim NewStr As String = S
        If 宽字符转换为窄字符 Then
            ' With the flag set, full-width characters are narrowed first, so full-width digits
            ' and dots are checked as ASCII.
            NewStr = StrConv(NewStr, VbStrConv.Narrow)
        End If
        Dim CountOfCrunchL As Integer = Len(NewStr) - 1
        For Counter As Integer = 0 To CountOfCrunchL
            If Not Char.IsDigit(NewStr.Chars(Counter)) Then
                If CStr(NewStr.Chars(Counter)) <> "." Then
                    Return False
                End If
            End If
        Next
        ' The loop allows only digits and dots, and this line caps dots at one. "12." returns
        ' True, "1.2.3" returns False, and an empty string returns True.
        Return (Len(NewStr) - Len(Replace(NewStr, ".", ""))) <= 1
    End Function

    <Extension()>
    Public Function 是纯数字(S As String, Optional 宽字符转换为窄字符 As Boolean = False) As Boolean
        Dim ACharStr As String = "0123456789"
        ' A minus is accepted only at the start. "1-2" fails here, while "-12" goes on with the
        ' minus stripped.
        If S.Contains("-") AndAlso Not S.StartsWith("-") Then
            Return False
        End If
        Dim NewStr As String = S
        If 宽字符转换为窄字符 Then
            NewStr = StrConv(NewStr, VbStrConv.Narrow)
        End If
        If NewStr.StartsWith("-") Then
            ' Only one leading minus is removed, so "--1" fails in the loop, while "-" alone or an
            ' empty string leaves nothing to test and returns True.
            NewStr = NewStr.Substring(1)
        End If
        Dim CountOfCrunchL As Integer = Len(NewStr) - 1
        For Counter As Integer = 0 To CountOfCrunchL
            If Not ACharStr.Contains(NewStr.Substring(Counter, 1)) Then
                Return False
            End If
        Next
        Return True
    End Function

    <Extension()>
    Public Function 不是纯数字(S As String, Optional 宽字符转换为窄字符 As Boolean = False) As Boolean
        Dim ACharStr As String = "0123456789"
        If S.Contains("-") AndAlso Not S.StartsWith("-") Then
            Return True
        End If
        Dim NewStr As String = S
        If 宽字符转换为窄字符 Then
            NewStr = StrConv(NewStr, VbStrConv.Narrow)
        End If
        If NewStr.StartsWith("-") Then
            NewStr = NewStr.Substring(1)
        End If
        Dim CountOfCrunchL As Integer = Len(NewStr) - 1
        For Counter As Integer = 0 To CountOfCrunchL
            If Not ACharStr.Contains(NewStr.Substring(Counter, 1)) Then
                Return True
            End If
        Next
        Return False
    End Function

End Module
End Namespace
