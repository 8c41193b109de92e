Imports System.Net.Http
Imports ZENRILIN

Public Class ZenCalteViaTests
    ''' <summary>
    ''' J1: the server listens on its port, lists what it registered and answers a GET over HTTP.
    ''' The library holds no [WebAPI] class (BuildApiList scans only its own assembly) and the
    ''' method name sits behind a hidden separator, so the answer is empty.
    ''' </summary>
    <Fact>
    Public Sub ServerStartsAndAnswersOverHttp()
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim port = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        Dim s As New CalteVia() With {.绑定端口 = port}
        s.启动服务()
        Try
            Assert.True(s.监听状态)
            Assert.Equal(port, s.服务端信息.端口)
            Assert.Equal(0, s.服务端信息.类数量)
            Using c As New HttpClient()
                Dim r = c.GetAsync($"http://127.0.0.1:{port}/Add?a=1&b=2").Result
                Assert.Equal(200, CInt(r.StatusCode))
                Assert.Equal("", r.Content.ReadAsStringAsync().Result)
            End Using
        Finally
            s.停止服务()
        End Try
        Assert.False(s.监听状态)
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
