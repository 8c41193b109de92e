' Dispatches an incoming web API request to a registered method and hands the result back through
' a ByRef argument. HandleApiRequest walks the classes in _webApis, optionally keeping only the
' one whose route path matches the client's node path. It then either runs a default method when
' no method name was sent, or finds a method by name, checks its rate limit, updates call
' statistics, runs ProcessRequest and raises 收到API请求. FindApiMethod does a separate name lookup
' across all classes.
Imports System.ComponentModel
Imports System.Net.Http
Imports System.Net.Mime.MediaTypeNames
Imports System.Web
Imports System.Web.Script.Serialization
Imports ZENRILIN.神扩展
Namespace ZENRILIN
Partial Public Class CalteVia

    ''' <summary>
    ''' Yields the CODE_0017 message followed by the method name when the method takes parameters or
    ''' its return type has a non-empty full name; otherwise Nothing.
    ''' </summary>
    Private Function ResolveApiName(方法 As Reflection.MethodInfo) As String
        If 方法.GetParameters() IsNot Nothing Then
            If 方法.GetParameters().Length <> 0 Then
                Return "" & 错误信息内容(错误代码.CODE_0017, Nothing) & 方法.Name
            End If
        End If
        If 方法.ReturnType.FullName <> "" Then
            Return "" & 错误信息内容(错误代码.CODE_0017, Nothing) & 方法.Name
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Any exception ends with 返回 set to Nothing instead of propagating.
    ''' </summary>
    Private Sub HandleApiRequest(客户端 As WebAPI客户端, AApi方法 As 查询, ByRef 返回 As Object)
        Try
            If AApi方法.不存在 Then
                返回 = ""
                Return
            End If
            '输出请求参数
            If 配置.输出请求API名称 Then
                If AApi方法.参数列表 IsNot Nothing Then
                    For index = 0 To AApi方法.参数列表.Length - 1
                        Console.Write(String.Format("", AApi方法.参数列表(index).名称, AApi方法.参数列表(index).值, If(index <> AApi方法.参数列表.Length - 1, "", "")))
                    Next
                End If
            End If
            ' Lowercased and trimmed so it matches each class's lowercased _routePath; the filter
            ' applies only while 使用类名作为Url节点 is on, otherwise every class is searched.
            Dim 类名 As String = 客户端.节点路径.Trim().ToLower()
            '寻找List集合
            For Index1 = 0 To _webApis.Count - 1
                Dim aApiClass As WebAPI = _webApis(Index1)
                If 配置.使用类名作为Url节点 Then
                    If aApiClass._routePath.ToLower() <> 类名 Then
                        Continue For
                    End If
                End If
                ' With a blank method name, the first method whose IsReadOnly is true is run, and
                ' the handler returns. Exceptions in this branch are swallowed and the search
                ' continues.
                If 不存在或空白的(AApi方法.API方法名称, True) Then
                    Try
                        Dim 默认方法 = aApiClass._methods.第一个(Function(x) x.IsReadOnly)
                        If 默认方法.不存在 Then
                            返回 = ""
                        End If
                        返回 = If(ProcessRequest(默认方法, AApi方法, 客户端), "")
                        RaiseEvent 收到API请求(AApi方法.API方法名称, 客户端, AApi方法)
                        Return
                    Catch ex As Exception
                    End Try
                End If
                For Index2 = 0 To aApiClass._methods.Count - 1
                    Dim ApiMehod22 = aApiClass._methods(Index2)
                    '找到这个方法
                    If ApiMehod22.Method.Name.ToLower() = AApi方法.API方法名称.ToLower() Then
                        Try
                            ' A True result stops the call: status 403 and the CODE_0023 text with
                            ' {0} replaced by CallIntervalLimit, so a limit of 5 shows "5".
                            If CheckRateLimit(ApiMehod22, 客户端.IP) Then
                                客户端._context.Response.StatusCode = 403
                                返回 = 错误信息内容(错误代码.CODE_0023, Nothing).Replace("{0}", CStr(ApiMehod22.CallIntervalLimit))
                                Return
                            End If
                            ' LastCallTicks counts calls, and ParameterNames gathers each distinct
                            ' client IP once.
                            If 配置.启用调用统计 Then
                                ApiMehod22.LastCallTicks += 1
                                If ApiMehod22.ParameterNames.Count < Integer.MaxValue Then
                                    If Not ApiMehod22.ParameterNames.Contains(客户端.IP) Then
                                        ApiMehod22.ParameterNames.Add(客户端.IP)
                                    End If
                                End If
                            End If
                            '执行方法
                            返回 = If(ProcessRequest(ApiMehod22, AApi方法, 客户端), "")
                            ' Raised only after ProcessRequest returns. A failure sets 返回 to
                            ' Nothing and keeps scanning later methods.
                            RaiseEvent 收到API请求(AApi方法.API方法名称, 客户端, AApi方法)
                            Return
                        Catch ex As Exception
                            返回 = Nothing
                        End Try
                    End If
                Next
            Next
        Catch ex As Exception
            返回 = Nothing
        End Try
    End Sub
#Region "查找API方法"
    ''' <summary>
    ''' 获取API方法
    ''' </summary>
    ''' <param name="Api方法"></param>
    ''' <returns></returns>
    Private Function FindApiMethod(Api方法 As String) As APIMehods
        ' Returns the first method, scanning classes in order, whose name equals the argument
        ' case-insensitively; Nothing when none matches or on error.
        Try
            For Index1 = 0 To _webApis.Count - 1
                Dim ApiClass = _webApis(Index1)
                For Index2 = 0 To ApiClass._methods.Count - 1
                    Dim ApiMehod = ApiClass._methods(Index2)
                    ' For "users(x)" with class routing on, only methods whose lowercased
                    ' Description is "users" stay. The whole string is still compared with the
                    ' method name.
                    If Api方法.Contains("(") Then
                        If 配置.使用类名作为Url节点 Then
                            If ApiMehod.Description.ToLower() <> Api方法.Substring(0, Api方法.IndexOf("(")) Then
                                Continue For
                            End If
                        End If
                    End If
                    If ApiMehod.Method.Name.ToLower() = Api方法.ToLower() Then
                        Return ApiMehod
                    End If
                Next
            Next
            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
#End Region
End Class
End Namespace
