Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Testapi.TY

''' <summary>TY helper modules on the network: 获取网络时间, TYXZ下载, TYUDP. Every server runs on 127.0.0.1.</summary>
Public Class TYNetTests
    <Fact>
    Public Sub Net_time_is_the_Date_header_of_the_first_site_plus_8_hours()
        ' Port 0 lets the system pick a free port; this listener plays the HTTP proxy that every
        ' request passes through.
        Dim proxy As New TcpListener(IPAddress.Loopback, 0)
        proxy.Start()
        Dim requestLine As String = Nothing
        ' The server reads the request line, skips the headers up to the empty line and answers
        ' with a Date header and an empty body.
        Dim server = Task.Run(Sub()
                                  Using c = proxy.AcceptTcpClient(), s = c.GetStream()
                                      Dim reader As New IO.StreamReader(s)
                                      requestLine = reader.ReadLine()
                                      Do While reader.ReadLine() <> ""
                                      Loop
                                      Dim answer = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Date: Sat, 10 Feb 2024 04:00:00 GMT" & vbCrLf &
                                                                                "Content-Length: 0" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                                      s.Write(answer, 0, answer.Length)
                                  End Using
                              End Sub)
        ' The default proxy is process-wide, so it is saved here and restored in the Finally.
        Dim proxy0 = WebRequest.DefaultWebProxy
        ' True bypasses the proxy only for local addresses, and the time site is remote, so its
        ' request reaches the listener.
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & CType(proxy.LocalEndpoint, IPEndPoint).Port, True)
        Try
            ' The Date header's 04:00 GMT plus eight hours gives noon of the same day.
            Assert.Equal(#2/10/2024 12:00:00 PM#, CDate(获取网络时间()))
        Finally
            WebRequest.DefaultWebProxy = proxy0
            proxy.Stop()
        End Try
        ' Through a proxy the request line carries the absolute URL, which shows which site was
        ' asked first.
        Assert.StartsWith("GET http://www.baidu.com/ ", requestLine)
    End Sub

    ''' <summary>
    ''' Binding port 0 and stopping at once yields a port number that was free a moment ago.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim free As New TcpListener(IPAddress.Loopback, 0)
        free.Start()
        FreePort = CType(free.LocalEndpoint, IPEndPoint).Port
        free.Stop()
    End Function

    <Fact>
    Public Sub Downloader_saves_the_file_and_reports_size_speed_progress_and_done()
        ' 100000 bytes whose values cycle from 0 to 250, so a misplaced part changes the file's
        ' content.
        Dim data = Enumerable.Range(0, 100000).Select(Function(i) CByte(i Mod 251)).ToArray()
        Dim port = FreePort()
        Using http As New HttpListener()
            http.Prefixes.Add("http://127.0.0.1:" & port & "/")
            http.Start()
            Dim server = Task.Run(Sub()
                                      ' Each answer sends its Content-Length and a flushed first
                                      ' 40000 bytes; only the second answer pauses 1.5 seconds
                                      ' before the rest.
                                      For i = 1 To 2 ' 获取目标大小, then 开始下载 (which pauses after 40000 bytes)
                                          Dim ctx = http.GetContext()
                                          ctx.Response.ContentLength64 = data.Length
                                          ctx.Response.OutputStream.Write(data, 0, 40000)
                                          ctx.Response.OutputStream.Flush()
                                          If i = 2 Then Thread.Sleep(1500)
                                          ctx.Response.OutputStream.Write(data, 40000, data.Length - 40000)
                                          ctx.Response.Close()
                                      Next
                                  End Sub)
            Dim log As New List(Of String), progress As New List(Of Double)
            Dim download As New TYXZ下载 With {.下载连接 = "http://127.0.0.1:" & port & "/file.bin"}
            AddHandler download.获取目标大小事件, Sub(s) log.Add("size " & s)
            AddHandler download.已下载大小事件, Sub(s) log.Add("got " & s)
            AddHandler download.下载速度事件, Sub(s) log.Add("speed " & s)
            AddHandler download.下载进度事件, Sub(p) progress.Add(p)
            AddHandler download.下载完成事件, Sub() log.Add("done")
            AddHandler download.异常事件, Sub(ex) log.Add("error " & ex.ToString())
            ' The size query comes first and raises the size event, which is why it is the first
            ' log entry.
            download.获取目标大小()
            Dim file = IO.Path.GetTempFileName()
            download.开始下载(file)
            Assert.Equal(data, IO.File.ReadAllBytes(file))
            IO.File.Delete(file)
            ' 100000 bytes are reported as 0.1MB.
            Assert.Equal("size 0.1MB", log.First())
            Assert.Contains(log, Function(s) s Like "speed *KB/秒")
            ' The download ends with the total size, a speed of 0 and then the done event, in that
            ' order.
            Assert.Equal({"got 0.1MB", "speed 0", "done"}, log.Skip(log.Count - 3))
            ' 40000 of 100000 bytes is 40 percent, so a first value between 0.001 and 99 shows
            ' progress was reported during the pause.
            Assert.InRange(progress.First(), 0.001, 99) ' a part before the pause
            Assert.Equal(100, progress.Last())
            ' The server task finishing shows both requests were served.
            Assert.True(server.Wait(5000))
        End Using
    End Sub

    <Fact>
    Public Sub Downloader_finishes_two_downloads_from_one_host_each_after_a_size_query()
        Dim data = Enumerable.Range(0, 100000).Select(Function(i) CByte(i Mod 251)).ToArray()
        Dim url = "http://127.0.0.1:" & FreePort() & "/"
        Using http As New HttpListener()
            http.Prefixes.Add(url)
            http.Start()
            ' Four requests are expected: a size query and a download, twice.
            Dim server = Task.Run(Sub()
                                      For i = 1 To 4
                                          Dim ctx = http.GetContext()
                                          ctx.Response.ContentLength64 = data.Length
                                          ctx.Response.OutputStream.Write(data, 0, data.Length)
                                          ctx.Response.Close()
                                      Next
                                  End Sub)
            Dim download As New TYXZ下载 With {.下载连接 = url & "file.bin"}, done = 0, file = IO.Path.GetTempFileName()
            AddHandler download.下载完成事件, Sub() done += 1
            ' The downloads run on their own task so a stall fails the Wait after 20 seconds
            ' instead of hanging the test.
            Dim twice = Task.Run(Sub()
                                     For i = 1 To 2
                                         download.获取目标大小()
                                         download.开始下载(file)
                                     Next
                                 End Sub)
            Assert.True(twice.Wait(20000), "the second download stalled")
            ' The done event fired once for each download.
            Assert.Equal(2, done)
            Assert.Equal(data, IO.File.ReadAllBytes(file))
            IO.File.Delete(file)
        End Using
    End Sub

    <Fact>
    Public Sub Udp_server_raises_what_the_client_sent_and_its_reply_reaches_the_client()
        Dim server As New TYUDP.服务端()
        Dim received As String = Nothing
        ' The handler records the text and answers the address it came from, adding "收到 " in
        ' front.
        AddHandler server.接收到内容, Sub(s, from)
                                       received = s
                                       server.发送回复内容("收到 " & s, from)
                                   End Sub
        Assert.True(server.开始监听())
        Dim client As New TYUDP.客户端("127.0.0.1", 4987)
        Try
            Assert.True(client.发送内容("你好"))
            ' Receiving blocks until a reply comes, so it runs on a task with a ten-second limit.
            Dim reply = Task.Run(Function() client.接收回复内容())
            Assert.True(reply.Wait(10000), "no reply")
            Assert.Equal("收到 你好", reply.Result)
            Assert.Equal("你好", received)
        Finally
            ' Both ends are closed even when an assertion fails, so the port is free for the next
            ' run.
            client.断开UDP连接()
            Assert.True(server.断开UDP连接())
        End Try
    End Sub
End Class
