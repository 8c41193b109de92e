' Dispatches a request to an API method by reflection: it counts the call against the method's API
' info, lazily creates one target instance per method entry, binds request parameters to the
' method's parameters by name or by position, invokes the method and shapes the result. Bound
' values are converted with CTypeDynamic, and a missing optional parameter takes its default. Any
' exception thrown along the way becomes the response built by BuildErrorResponse.
Imports System.Reflection

Namespace ZENRILIN
Partial Public Class CalteVia

    Private Function InvokeApiMethod(ByVal ApiMehod As APIMehods, ByVal 请求 As 查询) As Object
        Try
            Dim 客户端类型名 As String = GetType(WebAPI客户端).Name
            Try
                ' Counting is best effort, since a failure in the lookup or the increment is
                ' swallowed and the call goes on. A lookup that succeeds but finds no info entry
                ' ends the call with Nothing.
                Dim 信息 As API信息 = FindApiInfo(ApiMehod.Method.Name)
                If Not Global.ZENRILIN.神扩展.神扩展.存在(信息) Then
                    Return Nothing
                End If
                信息._请求次数 += 1
            Catch 异常 As Exception
            End Try
            ' Taken together, these nested checks reject a non-public method only when it takes
            ' two or more parameters and the request brings none.
            If Not ApiMehod.IsPublic Then
                If ApiMehod.Method.GetParameters.Length <> 1 Then
                    If ApiMehod.Method.GetParameters.Length <> 0 Then
                        If 请求.参数列表.Length = 0 Then
                            If ApiMehod.Method.GetParameters.Length <> 0 Then
                                Return New 返回内容(错误代码.CODE_0009, Nothing)
                            End If
                        End If
                    End If
                End If
            End If
            ' The instance is created once and then reused by every later call through this same
            ' method entry, so the target type must be constructible by Activator.CreateInstance.
            If ApiMehod._cacheValue Is Nothing Then
                ApiMehod._cacheValue = Activator.CreateInstance(ApiMehod.TargetType)
            End If
            If ApiMehod._cacheValue Is Nothing Then
                Return ""
            End If
            Dim 返回s As New List(Of Object)
            Dim 参数存 As New List(Of 查询.参数)
            Dim 方法参数() As ParameterInfo = ApiMehod.Method.GetParameters
            If 方法参数.Length <> 0 Then
                ' A leading parameter whose type name matches WebAPI客户端 gets a placeholder
                ' carrying its own name and Nothing as value, so positional request values line up
                ' from index 1.
                If 方法参数(0).ParameterType.Name = 客户端类型名 Then
                    参数存.Add(New 查询.参数(方法参数(0).Name, Nothing))
                End If
            End If
            Dim 命名 As Boolean = False
            If 请求.参数列表.Length <> 0 Then
                ' Named and unnamed request parameters cannot be mixed: once any name is
                ' non-blank, a single blank name returns CODE_0010.
                For Each 参数 As 查询.参数 In 请求.参数列表
                    If Len(参数.名称.Trim) <> 0 Then
                        命名 = True
                        Exit For
                    End If
                Next
                If 命名 Then
                    For Each 参数 As 查询.参数 In 请求.参数列表
                        If Len(参数.名称.Trim) = 0 Then
                            Return New 返回内容(错误代码.CODE_0010, Nothing)
                        End If
                    Next
                End If
                参数存.AddRange(请求.参数列表)
            End If
            If 命名 Then
                For 序 As Integer = 0 To 方法参数.Length - 1
                    Dim 方法参数1 As ParameterInfo = 方法参数(序)
                    ' A parameter that MatchParameter cannot find and that has no default is
                    ' skipped, so the count check below catches it.
                    Dim 参数1 As 查询.参数 = MatchParameter(Nothing, 参数存, 方法参数1)
                    If 参数1 IsNot Nothing Then
                        返回s.Add(CTypeDynamic(参数1.值, 方法参数1.ParameterType))
                    ElseIf 方法参数1.IsOptional Then
                        返回s.Add(方法参数1.DefaultValue)
                    End If
                Next
            Else
                ' Example: for (client, id, Optional n = 5) with the request value "7", the list
                ' holds the placeholder and "7", so binding gives Nothing, 7 and then 5.
                For 序 As Integer = 0 To 方法参数.Length - 1
                    Dim 方法参数1 As ParameterInfo = 方法参数(序)
                    If 序 > 参数存.Count - 1 Then
                        If 方法参数1.IsOptional Then
                            返回s.Add(方法参数1.DefaultValue)
                        End If
                    Else
                        返回s.Add(CTypeDynamic(参数存(序).值, 方法参数1.ParameterType))
                    End If
                Next
            End If
            ' Any required parameter left unbound makes the argument list shorter than the
            ' signature, which returns CODE_0000.
            If 返回s.Count <> 方法参数.Count Then
                Return New 返回内容(错误代码.CODE_0000, Nothing)
            End If
            Dim 参数数 As Integer = 返回s.Count
            If 参数数 <> 0 Then
                Dim 参数数组 As Object() = 返回s.ToArray
                Dim 结果 As Object = ApiMehod.Method.Invoke(ApiMehod._cacheValue, 参数数组)
                If 结果 Is Nothing Then
                    Return Nothing
                End If
                ' Only a result whose full type name, with § turned into $, equals 常规XML is cast
                ' to 返回内容 and owned by this instance. Its _text wins over 数据 whenever _text is
                ' non-empty.
                Dim 类型名 As String = 结果.GetType.FullName.ToString.Replace("§", "$")
                If 类型名 <> "常规XML" Then
                    If TypeOf 结果 Is DataTable Then
                        Return 反射.Json序列化.DataTable序列化(CType(结果, DataTable))
                    End If
                    Return 结果
                End If
                Dim 返回 As 返回内容 = CType(结果, 返回内容)
                返回._owner = Me
                If Len(返回._text) = 0 Then
                    Return 返回.数据
                End If
                Return 返回._text
            Else
                ' With no arguments, a Nothing result becomes an empty string, unlike the branch
                ' above, which returns Nothing.
                Dim 结果 As Object = ApiMehod.Method.Invoke(ApiMehod._cacheValue, Nothing)
                If 结果 Is Nothing Then
                    Return ""
                End If
                Dim 类型名 As String = 结果.GetType.FullName.ToString.Replace("§", "$")
                If 类型名 <> "常规XML" Then
                    If TypeOf 结果 Is DataTable Then
                        Return 反射.Json序列化.DataTable序列化(CType(结果, DataTable))
                    End If
                    Return 结果
                End If
                Dim 返回 As 返回内容 = CType(结果, 返回内容)
                返回._owner = Me
                If Len(返回._text) = 0 Then
                    Return 返回.数据
                End If
                Return 返回._text
            End If
        Catch ex As Exception
            Return BuildErrorResponse(ex)
        End Try
    End Function

End Class
End Namespace
