Imports System.Reflection
Imports ZENRILIN.神扩展

Namespace ZENRILIN
    Partial Public Class CalteVia

        ''' <summary>
        ''' Runs one web API call through a fixed chain of gates (registration lookup, identity,
        ''' access level, tokens, argument count) and then invokes the target method by reflection.
        ''' The chain ends at the first failed gate, which sets a 403 or 400 status and returns an
        ''' 错误返回 payload. Otherwise the method's return value is converted into a response body.
        ''' </summary>
        Private Function ExecuteApiMethod(ByVal _WebAPI信息 As APIMehods, ByVal x As 查询, ByVal _HTTP As WebAPI客户端) As Object
            Dim 返回结果 As Object = Nothing
            Try
                Dim 客户端类型$ = GetType(WebAPI客户端).ToString()

                Try
                    ' A method with no registered API信息 returns Nothing before any checks run. A
                    ' registered one has its request counter bumped. An exception from this lookup
                    ' is caught and ignored, so processing goes on to the checks below.
                    Dim 调用信息 As API信息 = Me.获取API信息(_WebAPI信息.Method.ToString())
                    If Not 神扩展.神扩展.存在(Of API信息)(调用信息) Then
                        返回结果 = Nothing
                        Return 返回结果
                    End If
                    调用信息._请求次数 += 1
                Catch ex As Exception
                End Try

                Dim 已授权 As Boolean = False
                Try
                    If _WebAPI信息.IsDebug Then
                        已授权 = True
                    Else
                        Dim 身份通过 As Boolean = False
                        RaiseEvent 验证身份(_HTTP, 身份通过)
                        If 身份通过 Then
                            已授权 = True
                        End If
                    End If
                Catch ex As Exception
                End Try

                ' The access-level checks run before the identity result is acted on, so a request
                ' can be refused with CODE_0032 even when it would also fail identity.
                Try
                    Dim 异步 As Boolean = _WebAPI信息.IsAsync
                    If 异步 Then
                        Dim 权限值 As Integer = -1
                        RaiseEvent 请求访问权限(_HTTP, 权限值)
                        ' Async methods need an exact match with Priority. If no handler sets the
                        ' value, it stays at -1 and fails unless Priority is -1.
                        If 权限值 <> _WebAPI信息.Priority Then
                            _HTTP._context.Response.StatusCode = 403
                            返回结果 = 错误返回(错误代码.CODE_0032, Nothing)
                            Return 返回结果
                        End If
                    ElseIf _WebAPI信息.IsDistributed Then
                        Dim 访问值 As Integer = -1
                        RaiseEvent 请求访问权限(_HTTP, 访问值)
                        ' Distributed methods need a value at least SortOrder. For example, with
                        ' SortOrder 3, a handler value of 2 is refused and 3 or 5 passes.
                        If 访问值 < _WebAPI信息.SortOrder Then
                            _HTTP._context.Response.StatusCode = 403
                            返回结果 = 错误返回(错误代码.CODE_0032, Nothing)
                            Return 返回结果
                        End If
                    End If
                Catch ex As Exception
                End Try

                If Not 已授权 Then
                    _HTTP._context.Response.StatusCode = 403
                    返回结果 = 错误返回(错误代码.CODE_0014, Nothing)
                    Return 返回结果
                End If

                ' Methods with parameters need a token that parses as a time-limited token. A
                ' parse failure gives CODE_0028 and a failed verification gives CODE_0029.
                If _WebAPI信息.HasParameters Then
                    Dim 时效令牌 As 令牌系统.DS时效令牌 = 令牌系统.DS时效令牌.解析(_HTTP.令牌)
                    If 时效令牌 Is Nothing Then
                        _HTTP._context.Response.StatusCode = 403
                        返回结果 = 错误返回(错误代码.CODE_0028, Nothing)
                        Return 返回结果
                    End If
                    If Not 时效令牌.验证() Then
                        _HTTP._context.Response.StatusCode = 403
                        返回结果 = 错误返回(错误代码.CODE_0029, Nothing)
                        Return 返回结果
                    End If
                End If

                ' Locked methods need a key token on top of that. It shares CODE_0028 for a parse
                ' failure but uses CODE_0031 for a failed verification.
                If _WebAPI信息.IsLocked Then
                    Dim 密钥令牌 As 令牌系统.DS密钥令牌 = 令牌系统.DS密钥令牌.解析(_HTTP.令牌)
                    If 密钥令牌 Is Nothing Then
                        _HTTP._context.Response.StatusCode = 403
                        返回结果 = 错误返回(错误代码.CODE_0028, Nothing)
                        Return 返回结果
                    End If
                    If Not 密钥令牌.验证() Then
                        _HTTP._context.Response.StatusCode = 403
                        返回结果 = 错误返回(错误代码.CODE_0031, Nothing)
                        Return 返回结果
                    End If
                End If

                If Not _WebAPI信息.IsPublic AndAlso _WebAPI信息.Method.GetParameters().Length <> 1 Then
                    ' A method that expects arguments but got no query parameters must at least
                    ' have a POST body, or the call fails with 400 CODE_0009.
                    If _WebAPI信息.Method.GetParameters().Length <> 0 AndAlso
                        x.参数列表.Length = 0 AndAlso
                        DirectCast(_WebAPI信息.Method, MethodInfo).GetParameters().Length <> 0 Then
                        If String.IsNullOrEmpty(_HTTP.POST数据) Then
                            _HTTP._context.Response.StatusCode = 400
                            返回结果 = 错误返回(错误代码.CODE_0009, Nothing)
                            Return 返回结果
                        End If
                    End If

                    ' 校验 drops below 2 only when the method declares more parameters than the
                    ' query supplied. For example, 3 declared and 2 supplied gives 400 CODE_0000,
                    ' while 2 declared and 3 supplied passes.
                    Dim 校验 As Short = 2
                    If DirectCast(_WebAPI信息.Method, MethodInfo).GetParameters().Length > x.参数列表.Length Then
                        If _WebAPI信息.Method.GetParameters().Length <> x.参数列表.Length Then
                            校验 -= 1S
                        End If
                    End If
                    If 校验 <> 2 Then
                        _HTTP._context.Response.StatusCode = 400
                        返回结果 = 错误返回(错误代码.CODE_0000, Nothing)
                        Return 返回结果
                    End If
                End If

                ' The target instance is created once through its parameterless constructor and
                ' cached on the APIMehods object, so later calls reuse it.
                If _WebAPI信息._cacheValue Is Nothing Then
                    _WebAPI信息._cacheValue = Activator.CreateInstance(_WebAPI信息.TargetType)
                End If
                If _WebAPI信息._cacheValue Is Nothing Then
                    返回结果 = ""
                    Return 返回结果
                End If

                Dim POSTSTRING As New List(Of Object)
                Dim FILEPOSTSTRING As New List(Of 查询.参数)
                Dim 方法参数() As ParameterInfo = _WebAPI信息.Method.GetParameters()

                ' A leading client-typed parameter gets the client object as its first candidate,
                ' which shifts the positional mapping below by one.
                If 方法参数.Length <> 0 AndAlso 方法参数(0).ParameterType.ToString() = 客户端类型 Then
                    FILEPOSTSTRING.Add(New 查询.参数(方法参数(0).Name, _HTTP))
                End If

                ' Query parameters are all-or-nothing. If any one has content, each must have it.
                ' For example, a=1 with b empty fails with 400 CODE_0010.
                Dim 有内容 As Boolean = False
                If x.参数列表.Length <> 0 Then
                    Dim 参数列表 = x.参数列表
                    For i = 0 To 参数列表.Length - 1
                        If Len(CStr(参数列表(i).内容)) <> 0 Then
                            有内容 = True
                            Exit For
                        End If
                    Next
                    If 有内容 Then
                        Dim 检查列表 = x.参数列表
                        For j = 0 To 检查列表.Length - 1
                            If Len(CStr(检查列表(j).内容)) = 0 Then
                                _HTTP._context.Response.StatusCode = 400
                                返回结果 = 错误返回(错误代码.CODE_0010, Nothing)
                                Return 返回结果
                            End If
                        Next
                    End If
                    FILEPOSTSTRING.AddRange(x.参数列表)
                End If

                If 有内容 Then
                    For i = 0 To 方法参数.Length - 1
                        Dim 方法参 As ParameterInfo = 方法参数(i)
                        Dim 匹配参数 As 查询.参数 = Me.查找参数(_HTTP, FILEPOSTSTRING, 方法参)
                        If 匹配参数 IsNot Nothing Then
                            ' Convert.ChangeType throws when the value cannot be converted. The
                            ' outer Catch turns that into the 报错 result.
                            POSTSTRING.Add(Convert.ChangeType(匹配参数.值, 方法参.ParameterType))
                        ElseIf 方法参.IsOptional Then
                            POSTSTRING.Add(方法参.DefaultValue)
                        End If
                    Next
                Else
                    ' Without values, arguments are taken by position from the candidate list.
                    ' Positions past the end use the default value, but only for optional
                    ' parameters.
                    For i = 0 To 方法参数.Length - 1
                        Dim 方法参 As ParameterInfo = 方法参数(i)
                        If i > FILEPOSTSTRING.Count - 1 Then
                            If 方法参.IsOptional Then
                                POSTSTRING.Add(方法参.DefaultValue)
                            End If
                        ElseIf 方法参.ParameterType.ToString() = "" Then
                            POSTSTRING.Add(_HTTP.POST数据)
                        Else
                            POSTSTRING.Add(Convert.ChangeType(FILEPOSTSTRING(i).值, 方法参.ParameterType))
                        End If
                    Next
                End If

                ' A public single-parameter method always receives the raw POST body, replacing
                ' whatever was built above.
                If 方法参数.Length = 1 AndAlso _WebAPI信息.IsPublic Then
                    POSTSTRING.Clear()
                    POSTSTRING.Add(_HTTP.POST数据)
                End If

                ' Every declared parameter must have produced exactly one argument. For example, 2
                ' parameters with one non-optional match missing gives 1 ≠ 2 and 400 CODE_0000.
                If POSTSTRING.Count <> 方法参数.Count() Then
                    _HTTP._context.Response.StatusCode = 400
                    返回结果 = 错误返回(错误代码.CODE_0000, Nothing)
                    Return 返回结果
                End If

                If POSTSTRING.Count = 0 Then
                    Dim 返回值 As Object = _WebAPI信息.Method.Invoke(_WebAPI信息._cacheValue, Nothing)
                    If 返回值 Is Nothing Then
                        返回结果 = ""
                        Return 返回结果
                    End If
                    Dim 返回类型$ = 返回值.GetType().FullName.ToLower().Replace("", "")
                    If 返回类型 = "" Then
                        ' A 返回内容 result is given its owner and client before 执行 runs. Its _text is
                        ' preferred when non-empty, and its 返回数据 is used otherwise.
                        Dim _HTTPRET As 返回内容 = CType(返回值, 返回内容)
                        _HTTPRET._owner = Me
                        _HTTPRET._client = _HTTP
                        _HTTPRET.执行(_HTTP)
                        If Len(_HTTPRET._text) <> 0 Then
                            返回结果 = _HTTPRET._text
                        Else
                            返回结果 = _HTTPRET.返回数据
                        End If
                    ElseIf 返回类型 = "" Then
                        返回结果 = CType(返回值, Image).图片转BASE64()
                    ElseIf 返回类型 = "" Then
                        返回结果 = CType(返回值, Bitmap).位图转BASE64()
                    ElseIf TypeOf 返回值 Is DataTable Then
                        返回结果 = CType(返回值, DataTable).DATATABLE转JSON
                    Else
                        返回结果 = 返回值
                    End If
                Else
                    ' From here on the result conversion is the same as the no-argument branch.
                    ' Only the order of the _text test is reversed.
                    Dim 调用参数 As Object() = POSTSTRING.ToArray()
                    Dim 返回值 As Object = _WebAPI信息.Method.Invoke(_WebAPI信息._cacheValue, 调用参数)
                    If 返回值 Is Nothing Then
                        返回结果 = Nothing
                        Return 返回结果
                    End If
                    Dim 返回类型$ = 返回值.GetType().FullName.ToLower().Replace("", "")
                    If 返回类型 = "" Then
                        Dim _HTTPRET As 返回内容 = CType(返回值, 返回内容)
                        _HTTPRET._owner = Me
                        _HTTPRET._client = _HTTP
                        _HTTPRET.执行(_HTTP)
                        If Len(_HTTPRET._text) = 0 Then
                            返回结果 = _HTTPRET.返回数据
                        Else
                            返回结果 = _HTTPRET._text
                        End If
                    ElseIf 返回类型 = "" Then
                        返回结果 = CType(返回值, Image).图片转BASE64()
                    ElseIf 返回类型 = "" Then
                        返回结果 = CType(返回值, Bitmap).位图转BASE64()
                    ElseIf TypeOf 返回值 Is DataTable Then
                        返回结果 = CType(返回值, DataTable).DATATABLE转JSON
                    Else
                        返回结果 = 返回值
                    End If
                End If
            Catch ex As Exception
                返回结果 = Me.报错(ex)
            End Try
            ' The early returns above leave directly. This line returns either the converted
            ' invocation result or the 报错 output from the outer Catch.
            Return 返回结果
        End Function

    End Class
End Namespace
