' Throttles repeated calls per caller key by keeping a last-request time in the method object's
' RequestTimes list, and looks up API entries by name across the server's API classes.
Namespace ZENRILIN
Partial Public Class CalteVia

    ''' <summary>
    ''' 判断请求是否过快
    ''' </summary>
    ''' <param name="myAPIMehods_Instance"></param>
    ''' <param name="请求的API"></param>
    ''' <returns></returns>
    Private Function CheckRateLimit(ByVal myAPIMehods_Instance As APIMehods, ByVal 请求的API As String) As Boolean
        Try
            Dim 返回值 As Boolean = False
            Dim 已找到 As Boolean = False

            ' A limit of zero turns throttling off.
            If myAPIMehods_Instance.CallIntervalLimit = 0UI Then Return False

            For Each 记录 In myAPIMehods_Instance.RequestTimes
                If CStr(记录.ClientAddress) = 请求的API Then
                    ' With a limit of 5, a call 3 seconds after the last one gives True; the time
                    ' is reset either way, so steady rapid calls stay blocked.
                    If DateDiff(DateInterval.Second, 记录.RequestTime, Now) < myAPIMehods_Instance.CallIntervalLimit Then
                        返回值 = True
                    End If
                    记录.RequestTime = Now
                    已找到 = True
                    Exit For
                End If
            Next

            Dim 新记录 As New IP请求时间
            新记录.ClientAddress = 请求的API
            新记录.RequestTime = Now
            ' Only keys not already listed get a new record.
            If Not 已找到 AndAlso myAPIMehods_Instance.RequestTimes.Count < Integer.MaxValue Then
                myAPIMehods_Instance.RequestTimes.Add(新记录)
            End If

            Return 返回值
        Catch ex As Exception
            ' Any error counts as too fast.
            Return True
        End Try

    End Function

    Private Function FindApiInfo(ByVal 请求字段 As String) As API信息
        For Each apiClass In _serverInfo._API类
            For Each api In apiClass._API列表
                ' The first name match across all classes wins.
                If api._名称 = 请求字段 Then Return api
            Next
        Next

        Return Nothing
    End Function

End Class
End Namespace
