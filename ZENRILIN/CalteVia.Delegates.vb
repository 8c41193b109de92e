' Event delegates of CalteVia; signatures as their RaiseEvent calls pass them.
Namespace ZENRILIN
    Partial Public Class CalteVia

        Public Delegate Sub 请求访问权限EventHandler(客户端 As WebAPI客户端, ByRef 权限 As Integer)
        Public Delegate Sub 验证身份EventHandler(客户端 As WebAPI客户端, ByRef 身份有效 As Boolean)
        Friend Delegate Sub 收到客户端请求EventHandler(请求 As 连接请求)
        ''' <summary>AApi方法 is the method entry (APIMehods, Friend), passed as Object so that the event stays Public.</summary>
        Public Delegate Sub 收到API请求EventHandler(API方法名称 As String, 客户端 As WebAPI客户端, AApi方法 As Object)
        Public Delegate Sub 收到客户端连接EventHandler(客户端 As WebAPI客户端)
        Public Delegate Sub 收到从站回应EventHandler(从站 As 配置ws.从站, 数据 As Byte())
        Public Delegate Sub 完成重定向请求EventHandler(客户端 As WebAPI客户端)
        Public Delegate Sub 开始重定向请求EventHandler(客户端 As WebAPI客户端)
        Public Delegate Sub 监听已启动EventHandler()
        Public Delegate Sub 监听已停止EventHandler()
        Public Delegate Sub 遇到错误EventHandler(ex As Exception)

    End Class
End Namespace
