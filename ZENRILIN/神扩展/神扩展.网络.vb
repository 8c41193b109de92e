' Members of module 神扩展 that the download extensions (神扩展.文本提取与下载.vb, 神扩展.网址下载.vb, 神扩展.下载与读取文本.vb) call and no file holds.
Imports System.Net
Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>URL 参数 "a=1&amp;b=2" (each 请求参数.ToString, joined by 分割符)</summary>
    <Extension>
    Public Function 拼接为字符串(参数 As 请求参数(), Optional 分割符 As String = "&") As String
        Return String.Join(分割符, 参数.Where(Function(p) p IsNot Nothing).Select(Function(p) p.ToString()))
    End Function

    Public Function 转为URL参数(参数 As 请求参数()) As String
        Return 参数.拼接为字符串()
    End Function

    ''' <summary>copies the headers of 源 (may be Nothing) into 目标</summary>
    Public Sub 复制请求头(源 As WebHeaderCollection, 目标 As WebHeaderCollection)
        If 源 Is Nothing Then Return
        源.追加到(目标)
    End Sub

End Module
End Namespace
