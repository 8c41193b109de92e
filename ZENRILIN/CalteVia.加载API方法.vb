' Scans an API type's instance methods by reflection and registers each one marked with CalteVia方法
' as an APIMehods entry on the given WebAPI, copying its attribute settings into that entry. Every
' entry from one call shares a single instance of the type. SetDefaultMethod checks each method
' first and records at most one 默认执行 method in _handlerMethod. When _serverInfo._API类 holds a
' matching class, a descriptive API信息 record is also built, and LoadParameters fills in its
' parameter list. Any validation failure throws and stops the scan.
Imports ZENRILIN.神扩展
Imports System.Web
Namespace ZENRILIN
Partial Public Class CalteVia


    Private Sub LoadApiMethods(client As WebAPI客户端, webApi As WebAPI, apiType As Type)
        Try
            Dim _类 = _serverInfo._API类.其中一个(
               Function(x) x.类 = apiType
           )
            ' Needs a parameterless constructor, or the call throws. This one object serves every
            ' method registered below.
            Dim _实例 As Object = Activator.CreateInstance(apiType)
            ' Static methods are left out. Inherited public methods, such as those from Object,
            ' are seen too, but they are skipped unless they carry CalteVia方法.
            For Each _Me As Reflection.MethodInfo In apiType.GetMethods(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
                ' Runs before the handler-attribute check, so a method marked as default is
                ' recorded even without a CalteVia方法 attribute.
                SetDefaultMethod(_Me)
                Dim _Attrs() As Object = _Me.GetCustomAttributes(GetType(CalteVia方法), True)
                If _Attrs Is Nothing OrElse _Attrs.Length = 0 Then
                    Continue For
                End If
                ' Only the first CalteVia方法 attribute is read.
                Dim v_DSWebAttr As CalteVia方法 = DirectCast(_Attrs(0), CalteVia方法)
                Dim _I As New APIMehods
                _I.TargetType = apiType
                _I._cacheValue = _实例
                _I.Method = _Me
                _I.RouteName = v_DSWebAttr.说明
                _I.AllowAnonymous = v_DSWebAttr.隐藏
                _I.Description = apiType.Name
                _I.CallIntervalLimit = v_DSWebAttr.单IP调用限制间隔
                _I.IsReadOnly = v_DSWebAttr.默认API
                ' GetCustomAttributes returns an array typed as the requested attribute, so this
                ' DirectCast succeeds. An empty array means the attribute is absent.
                Dim _身份验证() As 身份验证 = DirectCast(_Me.GetCustomAttributes(GetType(身份验证), True), 身份验证())
                If _身份验证 IsNot Nothing AndAlso _身份验证.Length <> 0 Then
                    _I.IsEnabled = True
                End If
                Dim _访问权限() As 访问权限 = DirectCast(_Me.GetCustomAttributes(GetType(访问权限), True), 访问权限())
                If _访问权限 IsNot Nothing AndAlso _访问权限.Length <> 0 Then
                    _I.SortOrder = _访问权限(0)._accessLevel
                    _I.IsDistributed = True
                End If
                Dim _特定访问权限() As 特定访问权限 = DirectCast(_Me.GetCustomAttributes(GetType(特定访问权限), True), 特定访问权限())
                If _特定访问权限 IsNot Nothing AndAlso _特定访问权限.Length <> 0 Then
                    _I.Priority = _特定访问权限(0)._specificAccessLevel
                    _I.IsAsync = True
                End If
                Dim _验证令牌() As Object = _Me.GetCustomAttributes(GetType(令牌系统.验证令牌), True)
                If _验证令牌 IsNot Nothing AndAlso _验证令牌.Length <> 0 Then
                    For Each _Token As 令牌系统.验证令牌 In _验证令牌
                        Select Case _Token._tokenType
                            Case 令牌系统.令牌类型.DS时效令牌
                                _I.HasParameters = True
                            Case 令牌系统.令牌类型.DS密钥令牌
                                _I.IsLocked = True
                        End Select
                    Next
                End If
                Dim _返回内容类型() As Object = _Me.GetCustomAttributes(GetType(返回内容类型), True)
                If _返回内容类型 IsNot Nothing AndAlso _返回内容类型.Length <> 0 Then
                    _I.ContentType = DirectCast(_返回内容类型(0), 返回内容类型)
                End If
                _I.DefaultValue = webApi.ToString()
                _I.Initialize()
                ' A Nothing or empty string means the entry is valid, because Len of Nothing is 0.
                ' On an error, entries already added to webApi._methods stay there.
                Dim _错误 As String = _I.Validate(client)
                If Len(_错误) <> 0 Then
                    Throw New Exception(_错误)
                End If
                webApi._methods.Add(_I)
                If _类.存在 Then
                    Dim _API As New API信息
                    With _API
                        ._名称 = _Me.Name
                        ._说明 = DirectCast(_I.RouteName, String)
                        ._隐藏 = If(_I.AllowAnonymous, "True", "False")
                        ' For example, 0 gives "限制访问频率", and 5 gives "单IP请求次数：5".
                        ._请求频率限制 = If(_I.CallIntervalLimit = 0, "限制访问频率", $"单IP请求次数：{_I.CallIntervalLimit}")
                        ._身份验证 = If(_I.IsEnabled, "True", "False")
                        ._返回值类型 = _I.Method.ReturnType.Name
                        If _I.IsLocked Then
                            ._令牌 = "需要DS密钥令牌"
                        ElseIf _I.HasParameters Then
                            ._令牌 = "需要令牌"
                        Else
                            ._令牌 = "不需要"
                        End If
                    End With
                    _类._API列表.添加(_API, False)
                    LoadParameters(_API, _Me)
                End If
            Next
            ' _handlerMethod may also have been set by an earlier call. Either way, this call's
            ' instance is what gets kept.
            If _handlerMethod IsNot Nothing Then
                _cachedValue = _实例
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub LoadParameters(v_API As API信息, _API As Reflection.MethodInfo)
        ' An exception anywhere here ends the loop without being reported. Parameters added before
        ' it remain on the record.
        Try
            Dim _参数() As Reflection.ParameterInfo = _API.GetParameters
            If IsNothing(_参数) Then
                Exit Sub
            End If
            Dim i, 加入参数 As Integer
            加入参数 = _参数.Count - 1
            For i = 0 To 加入参数
                Dim _加入参数 As Reflection.ParameterInfo = _参数(i)
                Dim _参数项 As New 参数
                With _参数项
                    ._参数名称 = _加入参数.Name
                    ._参数类型 = _加入参数.ParameterType.Name
                    Dim v_Attr() As API参数 = DirectCast(_加入参数.GetCustomAttributes(GetType(API参数), True), API参数())
                    ' Only the first API参数 attribute's description is used.
                    If v_Attr.Length <> 0 Then
                        ._参数说明 = v_Attr(0).说明
                    End If
                    ._可选 = If(_加入参数.IsOptional, "True", "False")
                    If _加入参数.IsOptional Then
                        ' A default of Nothing leaves _默认值 as Nothing through the null-conditional
                        ' call.
                        ._默认值 = _加入参数.DefaultValue?.ToString()
                    End If
                End With
                v_API._参数.添加(_参数项, False)
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub SetDefaultMethod(e As Reflection.MethodInfo)
        ' Methods without a 默认执行 attribute return at once, so only marked methods go through the
        ' checks below.
        Dim _Attr() As Object = e.GetCustomAttributes(GetType(默认执行), True)
        If _Attr Is Nothing OrElse _Attr.Length = 0 Then
            Exit Sub
        End If
        ' ResolveApiName returns Nothing when the method is acceptable. Any text it returns
        ' becomes part of the exception message.
        Dim _错误 As String = ResolveApiName(e)
        If _错误 IsNot Nothing Then
            Throw New Exception($"默认执行方法无效：{_错误}，方法：{e.Name}")
        End If
        ' _handlerMethod persists across calls, so a second 默认执行 method in any loaded type throws.
        If Not _handlerMethod Is Nothing Then
            Throw New Exception($"默认执行方法无效：{错误信息内容(错误代码.CODE_0015, Nothing)}，方法：{e.Name}")
        Else
            _handlerMethod = e
        End If
    End Sub

End Class
End Namespace
