Imports System.Net.Http
Imports ZENRILIN

Public Class ZenCalteViaTests
    <CalteVia.WebAPI>
    Public Class Calc
        <CalteVia.CalteVia方法>
        Public Function Add(a As Integer, b As Integer) As Integer
            Return a + b
        End Function

        <CalteVia.CalteVia方法(默认API:=True)>
        Public Function Hello() As String
            Return "hi"
        End Function
    End Class

    ''' <summary>
    ''' J1: the server lists the [WebAPI] class of its caller (this assembly) and runs its method
    ''' through 执行方法. Over HTTP the method name sits behind a hidden separator, so a GET runs the
    ''' class's 默认API method, and a 验证身份 handler that leaves its flag False gets the 403.
    ''' </summary>
    <Fact>
    Public Sub ServerServesTheCallersApi()
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim port = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        Dim s As New CalteVia() With {.绑定端口 = port}
        AddHandler s.验证身份, Sub(客户端, ByRef 有效) 有效 = False
        s.启动服务()
        Try
            Assert.True(s.监听状态)
            Assert.Equal(port, s.服务端信息.端口)
            Assert.Contains(s.服务端信息.API类, Function(c) c.类名称 = NameOf(Calc))
            Assert.Equal(3, s.执行方法("Add", "a=1&b=2"))
            Using c As New HttpClient()
                Assert.Equal(403, CInt(c.GetAsync($"http://127.0.0.1:{port}/Add?a=1&b=2").Result.StatusCode))
            End Using
        Finally
            s.停止服务()
        End Try
        Assert.False(s.监听状态)
    End Sub

    ''' <summary>
    ''' J1: started on a named adapter ("lo"), the server listens on its address alone, 127.0.0.1
    ''' and not 127.0.0.2, and serves its caller's API from that first start.
    ''' </summary>
    <Fact>
    Public Sub ServerStartedOnAnAdapterListensThereAlone()
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim port = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        Dim s As New CalteVia() With {.绑定端口 = port}
        s.启动服务("lo")
        Try
            Assert.Equal(3, s.执行方法("Add", "a=1&b=2"))
            Using c As New Net.Sockets.TcpClient("127.0.0.1", port)
            End Using
            Assert.Throws(Of Net.Sockets.SocketException)(Sub() Call New Net.Sockets.TcpClient("127.0.0.2", port).Close())
        Finally
            s.停止服务()
        End Try
    End Sub

    Public Class Station
        <CalteVia.自动WebAPI>
        Public Property Name As String = "zen"
        <CalteVia.自动WebAPI>
        Public Property Count As Integer = 42
    End Class

    ''' <summary>
    ''' J1: the [自动WebAPI] properties of an object registered without a host name answer datagrams
    ''' naming them on UDP服务端口; an unknown name gets no answer, and 停止服务 frees the port.
    ''' </summary>
    <Fact>
    Public Sub UdpChannelAnswersAutoApis()
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim port = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        Dim s As New CalteVia() With {.绑定端口 = port, .UDP服务端口 = port}
        s.自动属性列表.Add(New Station())
        s.启动服务()
        Try
            Using c As New Net.Sockets.UdpClient()
                c.Client.ReceiveTimeout = 3000
                Dim ep As New Net.IPEndPoint(Net.IPAddress.Loopback, port)
                Dim ask = Function(q As String)
                              c.Send(Text.Encoding.UTF8.GetBytes(q), q.Length, New Net.IPEndPoint(Net.IPAddress.Loopback, port))
                              Return Text.Encoding.UTF8.GetString(c.Receive(ep))
                          End Function
                Assert.Equal("zen", ask("Name"))
                Assert.Equal("42", ask("Count"))
                Assert.Throws(Of Net.Sockets.SocketException)(Function() ask("Nope"))
            End Using
        Finally
            s.停止服务()
        End Try
        Using again As New Net.Sockets.UdpClient(port)
        End Using
    End Sub

    ''' <summary>
    ''' A key token a client sends (key and its MD5) is read back, but passes only once the server
    ''' has added the key with 添加DS密钥; reading it does not add it.
    ''' </summary>
    <Fact>
    Public Sub KeyTokenPassesOnlyForKeysTheServerAdded()
        Dim token = "zge-key-7" & 文件.MD5("zge-key-7", 文件.MD5格式.小写32位)
        Assert.False(CalteVia.令牌系统.DS密钥令牌.解析密钥令牌(token).有效())
        CalteVia.令牌系统.添加DS密钥("zge-key-7")
        Try
            Assert.True(CalteVia.令牌系统.DS密钥令牌.解析密钥令牌(token).有效())
        Finally
            CalteVia.令牌系统.删除DS密钥("zge-key-7")
        End Try
        Assert.Null(CalteVia.令牌系统.DS密钥令牌.解析密钥令牌("zge-key-7" & New String("0"c, 32)))
    End Sub
End Class
