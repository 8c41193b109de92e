' Translates the request's HTTP method into the 网络.请求类型 enumeration, and either joins two values
' into one string or passes them to P_获取GET或POST值.
Imports System.Net

Namespace ZENRILIN
Partial Public Class CalteVia

#Region "解析传入参数 摘要:包含GetDate,PostDate,GetPostSESSIONDate"

    '获取请求类型
    Private Function ParseHttpMethod(ByVal b As HttpListenerContext) As 网络.请求类型
        ' An empty method string yields 其他, while a non-empty but unrecognised one such as "PATCH"
        ' falls to 无.
        If Len(b.Request.HttpMethod) <> 0 Then
            ' Upper-casing makes the match case-insensitive, so "post" returns POST.
            Select Case b.Request.HttpMethod.ToUpper
                Case "GET"
                    Return 网络.请求类型.GET
                Case "POST"
                    Return 网络.请求类型.POST
                Case "HEAD"
                    Return 网络.请求类型.HEAD
                Case "PUT"
                    Return 网络.请求类型.PUT
                Case "DELETE"
                    Return 网络.请求类型.DELETE
                Case "OPTIONS"
                    Return 网络.请求类型.OPTIONS
                Case "TRACE"
                    Return 网络.请求类型.TRACE
                Case "CONNECT"
                    Return 网络.请求类型.CONNECT
                Case Else
                    Return 网络.请求类型.无
            End Select
        Else
            Return 网络.请求类型.其他
        End If
    End Function

    Private Shared Function TransformData(ByVal b As Object, ByVal e As Object, Optional ByVal Fix_Url参数名 As Boolean = False) As String
        If Fix_Url参数名 Then
            If Fix_Url参数名 = True Then
                ' With the flag set, b and e are joined as text, e.g. "id" and "7" give "id7".
                TransformData = String.Concat("", b, "", e)
            Else
                TransformData = ""
            End If
        Else
            ' Otherwise b goes as the first and e as the fourth argument, with two empty strings
            ' between.
            TransformData = P_获取GET或POST值(CStr(b), "", "", CStr(e))
        End If
    End Function

#End Region

End Class
End Namespace
