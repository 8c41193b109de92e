' Looks up a registered API method by a composite path and invokes it with the supplied arguments,
' and exposes listener state and events. Each 执行方法 overload builds a 查询 from the arguments and
' scans every method in every entry of _webApis. On a match it optionally counts the call and
' dispatches it. If nothing matches, or an error occurs, it returns Nothing.
Imports System.Net
Imports ZENRILIN
Namespace ZENRILIN
Partial Public Class CalteVia

    Public Event 监听已启动 As 监听已启动EventHandler
    Public Event 监听已停止 As 监听已停止EventHandler
    Public Event 遇到错误 As 遇到错误EventHandler
    Public ReadOnly Property 监听状态 As Boolean
        Get
            ' Reports False rather than failing when no listener has been created yet.
            If _httpListener Is Nothing Then Return False
            Return _httpListener.IsListening
        End Get
    End Property

    ''' <summary>
    ''' 执行方法
    ''' </summary>
    ''' <param name="方法名">方法路径，类名+.方法名</param>
    ''' <param name="参数"></param>
    ''' <returns></returns>
    Public Function 执行方法(方法名 As String, Optional 参数() As Object = Nothing) As Object
        Try
            ' BuildQuery may return Nothing, so an empty 查询 is used instead and the dispatch
            ' always receives an instance.
            Dim Web查询 As 查询 = BuildQuery(参数)
            If Web查询 Is Nothing Then Web查询 = New 查询
            For i = 0 To _webApis.Count - 1
                Dim Api集合 As WebAPI = _webApis(i)
                For n = 0 To Api集合._methods.Count - 1
                    Dim API信息 As APIMehods = Api集合._methods(n)
                    ' A method matches when its Description, then Api类名分隔符, then its method name,
                    ' joined in that order, equal 方法名 exactly.
                    If API信息.Description & Api类名分隔符 & API信息.Method.Name = 方法名 Then
                        ' If dispatch throws, the exception is discarded and scanning continues,
                        ' so a later entry with the same path may still run. The counter has
                        ' already been incremented by then.
                        Try
                            If Me.配置.启用调用统计 Then
                                API信息.LastCallTicks += 1
                            End If
                            执行方法 = InvokeApiMethod(API信息, Web查询)
                            Exit Function
                        Catch ex As Exception
                        End Try
                    End If
                Next
            Next
            执行方法 = Nothing
        Catch ex As Exception
            ' Outer failures are only logged, and the caller gets Nothing.
            WriteLog(ex.Message, "", "执行方法异常", Nothing)
        End Try
        执行方法 = Nothing
    End Function

    ''' <summary>
    ''' 执行方法
    ''' </summary>
    ''' <param name="方法名">方法路径，类名+.方法名</param>
    ''' <param name="参数"></param>
    ''' <returns></returns>
    Public Function 执行方法(Web客户端 As WebAPI客户端, 方法名 As String, Optional 参数() As Object = Nothing) As Object
        ' Same lookup as the first overload, but dispatch goes through ProcessRequest together
        ' with the given client.
        Try
            Dim Web查询 As 查询 = BuildQuery(参数)
            If Web查询 Is Nothing Then Web查询 = New 查询
            For i = 0 To _webApis.Count - 1
                Dim Api集合 As WebAPI = _webApis(i)
                For n = 0 To Api集合._methods.Count - 1
                    Dim API信息 As APIMehods = Api集合._methods(n)
                    If API信息.Description & Api类名分隔符 & API信息.Method.Name = 方法名 Then
                        Try
                            If Me.配置.启用调用统计 Then
                                API信息.LastCallTicks += 1
                            End If
                            执行方法 = ProcessRequest(API信息, Web查询, Web客户端)
                            Exit Function
                        Catch ex As Exception
                        End Try
                    End If
                Next
            Next
            执行方法 = Nothing
        Catch ex As Exception
            WriteLog(ex.Message, "", "执行方法异常", Nothing)
        End Try
        执行方法 = Nothing
    End Function

    Private Function ExtractSegment(b As String) As String
        ExtractSegment = b
        ExtractSegment = ExtractSegment.Replace("<?php", "?>")
        ' IndexOf returns -1 when "<?" is absent, making c equal to 1. The check below treats this
        ' as "start at 0".
        Dim c As Integer = ExtractSegment.IndexOf("<?") + 2
        If c < 2 Then
            c = 0
        Else
            ' If no "?>" follows, c becomes 0 and the whole text is kept. For "a<?x?>b", c is
            ' 3, then 4 + 2 = 6, giving "b".
            c = If(ExtractSegment.IndexOf("?>", c) < 0, 0, ExtractSegment.IndexOf("?>", c) + 2)
        End If
        ExtractSegment = ExtractSegment.Substring(c)
    End Function

End Class
End Namespace
