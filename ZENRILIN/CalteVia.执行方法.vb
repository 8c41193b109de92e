' Looks up an API method by name across the registered web API nodes and runs the first match,
' after turning a query-style parameter string into a 查询. Both 执行方法 overloads share ParseQuery,
' case-insensitive name matching and the per-method LastCallTicks counter. They differ in how the
' call is made and in optional filtering by node. BuildQuery produces the same 查询 shape from an
' array of items.
Namespace ZENRILIN
Partial Public Class CalteVia

#Region "执行接口方法"
    ''' <summary>
    ''' Dispatches through ProcessRequest with the client. If that call throws, the error is
    ''' discarded and the search moves on to any later method with the same name; Nothing is
    ''' returned when none succeeds.
    ''' </summary>
    Public Function 执行方法(ByVal Web客户端 As WebAPI客户端, ByVal 方法名 As String, ByVal 参数 As String) As Object
        Try
            ' Blank or null input parses to Nothing, so an empty 查询 is substituted and the callee
            ' always gets an object.
            Dim 查询参数 As 查询 = ParseQuery(参数)
            If 查询参数 Is Nothing Then
                查询参数 = New 查询
            End If
            For 节点序号 As Integer = 0 To _webApis.Count - 1
                Dim 节点 As WebAPI = _webApis(节点序号)
                For 方法序号 As Integer = 0 To 节点._methods.Count - 1
                    Dim 方法 As APIMehods = 节点._methods(方法序号)
                    If 方法.Method.Name.ToLower = 方法名.ToLower Then
                        Try
                            ' The counter goes up before dispatch, so calls that then throw are
                            ' counted too.
                            If Me.配置.启用调用统计 Then
                                方法.LastCallTicks += 1
                            End If
                            Return Me.ProcessRequest(方法, 查询参数, Web客户端)
                        Catch ex As Exception
                        End Try
                    End If
                Next
            Next
        Catch ex As Exception
            WriteLog(ex.Message, "", "CalteVia", Nothing)
        End Try
        Return Nothing
    End Function
#End Region

#Region "执行方法"
    ''' <summary>
    ''' Dispatches through InvokeApiMethod. A failure outside the per-method call returns Nothing
    ''' without logging.
    ''' </summary>
    Public Function 执行方法(ByVal 节点名称 As String, ByVal 方法名 As String, ByVal 参数 As String) As Object
        Try
            Dim 查询参数 As 查询 = ParseQuery(参数)
            If 查询参数 Is Nothing Then
                查询参数 = New 查询
            End If
            Dim 节点名 As String = Trim(节点名称)
            For 节点序号 As Integer = 0 To _webApis.Count - 1
                Dim 节点 As WebAPI = _webApis(节点序号)
                ' When enabled, only nodes whose lower-cased Url equals the trimmed name, compared
                ' as given, are searched.
                If Me.配置.匹配节点名称 Then
                    If 节点.Url.ToLower <> 节点名 Then
                        Continue For
                    End If
                End If
                For 方法序号 As Integer = 0 To 节点._methods.Count - 1
                    Dim 方法 As APIMehods = 节点._methods(方法序号)
                    If 方法.Method.Name.ToLower = 方法名.ToLower Then
                        Try
                            If Me.配置.启用调用统计 Then
                                方法.LastCallTicks += 1
                            End If
                            Return Me.InvokeApiMethod(方法, 查询参数)
                        Catch ex As Exception
                        End Try
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
#End Region

    ''' <summary>
    ''' Null or blank input returns Nothing. Otherwise a 查询 is returned, with 参数列表 left unset when
    ''' every segment is blank.
    ''' </summary>
    Private Function ParseQuery(ByVal 参数 As String) As 查询
        Try
            If 参数 IsNot Nothing Then
                If Len(Trim(参数)) = 0 Then
                    Return Nothing
                End If
                Dim 查询参数 As New 查询
                Dim 列表 As New List(Of 查询.参数)
                Dim 参数数组() As String = 参数.Split("&"c)
                Dim 区段长度 As Integer = 参数数组.Length - 1
                For 序号 As Integer = 0 To 区段长度
                    Dim 参数值 As String = 参数数组(序号)
                    If Len(Trim(参数值)) = 0 Then
                        Continue For
                    End If
                    ' Splits at the first '=' and trims only the name, so "a=1&&b=x=y&flag" gives
                    ' (a, 1), (b, x=y) and ("", flag), skipping the empty segment.
                    If 参数值.Contains("=") Then
                        Dim 名称 As String = Trim(参数值.Substring(0, 参数值.IndexOf("=")))
                        Dim 值 As String = 参数值.Substring(参数值.IndexOf("=") + 1)
                        列表.Add(New 查询.参数(名称, 值))
                    Else
                        列表.Add(New 查询.参数("", 参数值))
                    End If
                Next
                If 列表.Count <> 0 Then
                    查询参数.参数列表 = 列表.ToArray
                End If
                Return 查询参数
            End If
            Return Nothing
        Catch ex As Exception
            WriteLog(ex.Message, "", "CalteVia", Nothing)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Items pass through CStr. Unlike ParseQuery, names are not trimmed and blank items become
    ''' unnamed parameters. A null or empty array returns Nothing.
    ''' </summary>
    Private Function BuildQuery(ByVal 请求体 As Object()) As 查询
        Try
            If 请求体 IsNot Nothing AndAlso 请求体.Length <> 0 Then
                Dim 查询参数 As New 查询
                Dim 列表 As New List(Of 查询.参数)
                Dim 区段长度 As Integer = 请求体.Length - 1
                For 序号 As Integer = 0 To 区段长度
                    Dim 参数值 As String = CStr(请求体(序号))
                    If 参数值.Contains("=") Then
                        Dim 名称 As String = 参数值.Substring(0, 参数值.IndexOf("="))
                        Dim 值 As String = 参数值.Substring(参数值.IndexOf("=") + 1)
                        列表.Add(New 查询.参数(名称, 值))
                    Else
                        列表.Add(New 查询.参数("", 参数值))
                    End If
                Next
                If 列表.Count <> 0 Then
                    查询参数.参数列表 = 列表.ToArray
                End If
                Return 查询参数
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ' Any failure, such as an item CStr cannot convert, is logged and yields Nothing
            ' rather than a partial query.
            WriteLog(ex.Message, "", "CalteVia", Nothing)
            Return Nothing
        End Try
    End Function

End Class
End Namespace
