Imports System.Drawing
Imports System.Reflection
Imports ZENRILIN.神扩展.神扩展

Namespace ZENRILIN
Partial Public Class CalteVia

    ''' <summary>
    ''' Checks one HTTP API call against its registration and the client, then binds arguments and
    ''' invokes the method by reflection. The steps run in a fixed order: call counting, identity
    ''' and access-level checks raised as events, token checks, merging of query and client
    ''' parameters, argument binding, then conversion of the result. Each rejection sets the
    ''' response status to 403 or 400 and returns the 错误信息内容 for its error code. Any exception
    ''' reaching the outer handler is logged with its stack trace and turned into
    ''' BuildErrorResponse's result.
    ''' </summary>
    Private Function ProcessRequest(ByVal 方法 As APIMehods, ByVal 查询 As CalteVia.查询, ByVal 客户端 As WebAPI客户端) As Object
        Try
            ' A missing method entry yields an empty string rather than an error.
            If 方法.不存在 Then Return ""
            Dim 客户端类型名 As String = GetType(WebAPI客户端).Name

            Try
                ' An API with no info record returns Nothing before any check runs. A failure
                ' during lookup or counting is ignored and processing goes on.
                Dim 信息 As API信息 = FindApiInfo(方法.Method.Name)
                If 信息.存在 Then
                    信息._请求次数 += 1
                Else
                    Return Nothing
                End If
            Catch ex As Exception
            End Try

            Dim 已验证 As Boolean = False
            Try
                ' Debug methods skip the identity event. Otherwise the call counts as verified
                ' only if 身份有效 is True after 验证身份 is raised.
                If 方法.IsDebug Then
                    已验证 = True
                Else
                    Dim 身份有效 As Boolean = False
                    RaiseEvent 验证身份(客户端, 身份有效)
                    If 身份有效 Then 已验证 = True
                End If
            Catch ex As Exception
            End Try

            Try
                ' These access checks can verify a client that failed the identity check. For
                ' async methods the level must equal Priority exactly. The level starts at -1, so
                ' if it is left unchanged the call is refused unless Priority is -1.
                If 方法.IsAsync Then
                    Dim 访问级别 As Integer = -1
                    RaiseEvent 请求访问权限(客户端, 访问级别)
                    If 访问级别 <> 方法.Priority Then
                        客户端._context.Response.StatusCode = 403
                        Return 错误信息内容(错误代码.CODE_0032, Nothing)
                    End If
                    已验证 = True
                ElseIf 方法.IsDistributed Then
                    Dim 权限等级 As Integer = -1
                    RaiseEvent 请求访问权限(客户端, 权限等级)
                    ' Distributed methods need at least SortOrder. With SortOrder 2, level 3
                    ' passes and level 1 gets CODE_0032.
                    If 权限等级 >= 方法.SortOrder Then
                        已验证 = True
                    Else
                        客户端._context.Response.StatusCode = 403
                        Return 错误信息内容(错误代码.CODE_0032, Nothing)
                    End If
                End If
            Catch ex As Exception
                已验证 = False
            End Try

            ' An exception in the access block also ends here, because its handler clears 已验证.
            If Not 已验证 Then
                客户端._context.Response.StatusCode = 403
                Return 错误信息内容(错误代码.CODE_0014, Nothing)
            End If

            ' The timed and key token checks are independent, so a method with both flags must
            ' pass both. An unparsable token gives CODE_0028 in either case.
            If 方法.HasParameters Then
                Dim 访问时效码 As 令牌系统.DS时效令牌 = 令牌系统.DS时效令牌.解析时效令牌(客户端.令牌)
                If 访问时效码 Is Nothing Then
                    客户端._context.Response.StatusCode = 403
                    Return 错误信息内容(错误代码.CODE_0028, Nothing)
                End If
                If Not 访问时效码.有效 Then
                    客户端._context.Response.StatusCode = 403
                    Return 错误信息内容(错误代码.CODE_0029, Nothing)
                End If
            End If

            If 方法.IsLocked Then
                Dim 授权码 As 令牌系统.DS密钥令牌 = 令牌系统.DS密钥令牌.解析密钥令牌(客户端.令牌)
                If 授权码 Is Nothing Then
                    客户端._context.Response.StatusCode = 403
                    Return 错误信息内容(错误代码.CODE_0028, Nothing)
                End If
                If Not 授权码.有效() Then
                    客户端._context.Response.StatusCode = 403
                    Return 错误信息内容(错误代码.CODE_0031, Nothing)
                End If
            End If

            ' Query parameters come first in the merged list and client-supplied ones after them.
            ' That order matters for positional binding below.
            Dim 客户端参数 As List(Of CalteVia.查询.参数) = BuildQueryParameters(客户端, 方法.Method.GetParameters.Length, 方法.IsPublic)
            Dim 合并参数 As New List(Of CalteVia.查询.参数)
            If 查询.存在 Then
                If 查询.参数列表.Count <> 0 Then
                    合并参数.添加(查询.参数列表)
                End If
            End If
            If 客户端参数.存在 Then
                合并参数.添加(客户端参数)
            End If
            查询.参数列表 = 合并参数.ToArray

            ' This applies to non-public methods whose parameter count is not one. Parameters with
            ' no query values and no POST data give CODE_0009.
            If Not 方法.IsPublic AndAlso 方法.Method.GetParameters.Length <> 1 Then
                If 方法.Method.GetParameters.Length <> 0 AndAlso 查询.参数列表.Length = 0 Then
                    If 方法.Method.GetParameters.Length <> 0 AndAlso 客户端.POST数据.不存在 Then
                        客户端._context.Response.StatusCode = 400
                        Return 错误信息内容(错误代码.CODE_0009, Nothing)
                    End If
                End If

                Dim 方法参数 As ParameterInfo() = 方法.Method.GetParameters
                Dim 校验 As Short = 2
                ' Example: a method with three parameters and two merged values drops 校验 to 1,
                ' which fails when the client supplied no parameters.
                If 方法参数.Length > 查询.参数列表.Length Then
                    If 方法.Method.GetParameters.Length <> 查询.参数列表.Length Then
                        校验 -= 1S
                    End If
                End If

                If 客户端参数.不存在 Then
                    If 校验 <> 2 Then
                        客户端._context.Response.StatusCode = 400
                        Return 错误信息内容(错误代码.CODE_0000, Nothing)
                    End If
                ElseIf 方法参数.Length > 客户端参数.Count Then
                    ' When client parameters are present, having fewer of them than the method's
                    ' parameters gives CODE_0000.
                    If 方法.Method.GetParameters.Length <> 客户端参数.Count Then
                        客户端._context.Response.StatusCode = 400
                        Return 错误信息内容(错误代码.CODE_0000, Nothing)
                    End If
                End If
            End If

            ' One instance per method entry is created on first use and reused. If it is still
            ' Nothing, the call returns an empty string.
            If 方法._cacheValue Is Nothing Then
                方法._cacheValue = Activator.CreateInstance(方法.TargetType)
            End If
            If 方法._cacheValue Is Nothing Then Return ""

            Dim 调用参数 As New List(Of Object)
            Dim 参数列表 As New List(Of CalteVia.查询.参数)
            Dim 参数表 As ParameterInfo() = 方法.Method.GetParameters
            If 参数表.Length <> 0 Then
                ' Matched by type name. Unlike in InvokeApiMethod, the entry carries the client
                ' itself, so positional values start at the second parameter.
                If 参数表(0).ParameterType.Name = 客户端类型名 Then
                    参数列表.Add(New CalteVia.查询.参数(参数表(0).Name, 客户端))
                End If
            End If

            Dim 已命名 As Boolean = False
            ' As in InvokeApiMethod, one non-blank name makes the request named, and a blank name
            ' among named ones gives CODE_0010.
            If 查询.参数列表.Length <> 0 Then
                For Each 项 As CalteVia.查询.参数 In 查询.参数列表
                    If Len(Trim(项.名称)) <> 0 Then
                        已命名 = True
                        Exit For
                    End If
                Next
                If 已命名 Then
                    For Each 项 As CalteVia.查询.参数 In 查询.参数列表
                        If Len(Trim(项.名称)) = 0 Then
                            客户端._context.Response.StatusCode = 400
                            Return 错误信息内容(错误代码.CODE_0010, Nothing)
                        End If
                    Next
                End If
                参数列表.AddRange(查询.参数列表)
            End If

            If Not 已命名 Then
                ' Positional binding converts by index with Convert.ChangeType. A missing required
                ' parameter is simply skipped, and the count check below catches it.
                For 序号 As Integer = 0 To 参数表.Length - 1
                    Dim 参数信息 As ParameterInfo = 参数表(序号)
                    If 序号 <= 参数列表.Count - 1 Then
                        If 参数信息.ParameterType.Name <> "" Then
                            调用参数.Add(Convert.ChangeType(参数列表(序号).值, 参数信息.ParameterType))
                        Else
                            调用参数.Add(客户端.POST数据)
                        End If
                    ElseIf 参数信息.IsOptional Then
                        调用参数.Add(参数信息.DefaultValue)
                    End If
                Next
            Else
                For 序号 As Integer = 0 To 参数表.Length - 1
                    Dim 参数信息 As ParameterInfo = 参数表(序号)
                    ' Named binding asks MatchParameter for each method parameter. Unmatched
                    ' optional ones take their defaults.
                    Dim 匹配参数 As CalteVia.查询.参数 = MatchParameter(客户端, 参数列表, 参数信息)
                    If 匹配参数 IsNot Nothing Then
                        调用参数.Add(Convert.ChangeType(匹配参数.值, 参数信息.ParameterType))
                    ElseIf 参数信息.IsOptional Then
                        调用参数.Add(参数信息.DefaultValue)
                    End If
                Next
            End If

            If 参数表.Length = 1 Then
                ' A public single-parameter method receives the raw POST data, which replaces
                ' whatever was bound.
                If 方法.IsPublic Then
                    调用参数.Clear()
                    调用参数.Add(客户端.POST数据)
                End If
            End If

            ' Example: for a method with (a, b) where only a is bound, one argument is left, so
            ' the call returns CODE_0000 with status 400.
            If 调用参数.Count <> 参数表.Count Then
                客户端._context.Response.StatusCode = 400
                Return 错误信息内容(错误代码.CODE_0000, Nothing)
            End If

            Dim 参数数量 As Integer = 调用参数.Count
            ' Without arguments a Nothing result becomes an empty string. The branch with
            ' arguments returns Nothing instead.
            If 参数数量 = 0 Then
                Dim 结果 As Object = 方法.Method.Invoke(方法._cacheValue, Nothing)
                If 结果 Is Nothing Then Return ""
                Dim 类型名 As String = 结果.GetType.FullName.Trim.Replace("", "")
                If 类型名 = "" Then
                    Dim 内容 As 返回内容 = CType(结果, 返回内容)
                    内容._owner = Me
                    内容._client = 客户端
                    内容.WriteResponse(客户端)
                    If Len(内容._text) <> 0 Then
                        Return 内容._text
                    Else
                        Return 内容.数据
                    End If
                ElseIf 类型名 = "" Then
                    Return 图像输出(CType(结果, Image))
                ElseIf 类型名 = "" Then
                    Return 图像输出(CType(结果, Bitmap))
                ElseIf TypeOf 结果 Is DataTable Then
                    ' DataTable results are serialized to JSON. Other results are returned
                    ' unchanged.
                    Return 反射.Json序列化.DataTable序列化(CType(结果, DataTable))
                Else
                    Return 结果
                End If
            Else
                Dim 参数数组 As Object() = 调用参数.ToArray
                Dim 结果 As Object = 方法.Method.Invoke(方法._cacheValue, 参数数组)
                If 结果 Is Nothing Then Return Nothing
                Dim 类型名 As String = 结果.GetType.FullName.Trim.Replace("", "")
                If 类型名 = "" Then
                    Dim 内容 As 返回内容 = CType(结果, 返回内容)
                    内容._owner = Me
                    内容._client = 客户端
                    内容.WriteResponse(客户端)
                    If Len(内容._text) = 0 Then
                        Return 内容.数据
                    Else
                        Return 内容._text
                    End If
                ElseIf 类型名 = "" Then
                    Return 图像输出(CType(结果, Image))
                ElseIf 类型名 = "" Then
                    Return 图像输出(CType(结果, Bitmap))
                ElseIf TypeOf 结果 Is DataTable Then
                    Return 反射.Json序列化.DataTable序列化(CType(结果, DataTable))
                Else
                    Return 结果
                End If
            End If
        Catch ex As Exception
            ' Logging and the error response happen only here. Exceptions inside the inner Try
            ' blocks never reach this handler.
            WriteLog(ex.Message, "", "", Nothing)
            WriteLog(ex.StackTrace, "", "", Nothing)
            Return BuildErrorResponse(ex)
        End Try
    End Function

End Class
End Namespace
