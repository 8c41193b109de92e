Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' 截取: the text from 起始位置 (0-based) to the end, as the 提取…之后/之前 routines of 神扩展.提取转换比较.vb use it.
    ''' </summary>
    <Extension>
    Public Function 截取(S As String, 起始位置 As Integer) As String
        Return S.Substring(起始位置)
    End Function

    ''' <summary>
    ''' 截取: 长度 characters from 起始位置 (0-based).
    ''' </summary>
    <Extension>
    Public Function 截取(S As String, 起始位置 As Integer, 长度 As Integer) As String
        Return S.Substring(起始位置, 长度)
    End Function

    ''' <summary>
    ''' 分割成数组: the lines of a text (CR LF, CR or LF), optionally without blank lines and trimmed.
    ''' </summary>
    <Extension>
    Public Function 分割成数组(S As String, Optional 移除空行 As Boolean = False, Optional 去除首尾空白 As Boolean = False) As String()
        Dim 行 As IEnumerable(Of String) = S.Split(New String() {vbCrLf, vbCr, vbLf}, StringSplitOptions.None)
        If 去除首尾空白 Then 行 = 行.Select(Function(X) X.Trim())
        If 移除空行 Then 行 = 行.Where(Function(X) X.Trim() <> "")
        Return 行.ToArray()
    End Function

    ''' <summary>
    ''' 带: whether the text contains 子串.
    ''' </summary>
    <Extension>
    Public Function 带(S As String, 子串 As String, Optional 忽略大小写 As Boolean = False) As Boolean
        Return S.IndexOf(子串, If(忽略大小写, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)) >= 0
    End Function

    ''' <summary>
    ''' 文件是否存在: whether the path names an existing file.
    ''' </summary>
    <Extension>
    Public Function 文件是否存在(路径 As String) As Boolean
        Return IO.File.Exists(路径)
    End Function

    ''' <summary>
    ''' D调试输出: writes the text to the debug output.
    ''' </summary>
    <Extension>
    Public Sub D调试输出(S As String)
        Debug.WriteLine(S)
    End Sub

    ''' <summary>
    ''' StringToUnicode: every character as a \uXXXX escape ("中" gives "\u4e2d").
    ''' </summary>
    <Extension>
    Public Function StringToUnicode(S As String) As String
        Return String.Concat(S.Select(Function(C) "\u" & AscW(C).ToString("x4")))
    End Function

    ''' <summary>
    ''' UnicodeToString: turns the \uXXXX escapes of a text back into characters.
    ''' </summary>
    <Extension>
    Public Function UnicodeToString(S As String) As String
        Return System.Text.RegularExpressions.Regex.Replace(S, "\\u([0-9a-fA-F]{4})", Function(M) ChrW(Convert.ToInt32(M.Groups(1).Value, 16)))
    End Function

    ''' <summary>
    ''' _从网址获取图像: downloads the address and reads it as an image.
    ''' </summary>
    <Extension>
    Friend Function _从网址获取图像(网址 As String) As Bitmap
        Using 客户端 As New Net.WebClient, 流 As New IO.MemoryStream(客户端.DownloadData(网址))
            Return New Bitmap(流)
        End Using
    End Function

End Module
End Namespace
