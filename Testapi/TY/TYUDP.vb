' Text is exchanged as UTF-8 datagrams over UDP. The server binds a fixed port and polls for
' datagrams on a background thread. It raises an event with the text and the sender's endpoint,
' and callers pass that endpoint back to reply. The client binds a system-chosen port, connects to
' one remote address, sends text and reads replies only when asked. Most operations return False
' or an empty string on error instead of throwing.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Namespace TY
Public Module TYUDP

    Public Class 服务端
        Dim publisher As UdpClient = New UdpClient(4987) '这个是默认端口，你可以自己设具体用不用它都可以，范围是0到65535
        Dim ep As IPEndPoint = New IPEndPoint(IPAddress.Any, 0) 'ep里面记录的是客户端的IP和端口地址，所以能自动顺向发回消息
        Public Event 接收到内容(内容 As String, IPEndPoints As IPEndPoint)
        ''' <summary>
        ''' The thread is created once per instance, so calling 开始监听 a second time fails in Start
        ''' and returns False.
        ''' </summary>
        Dim 监听线程 As New Threading.Thread(AddressOf 线程)
        Public Sub New()
            publisher.Client.ReceiveTimeout = 100
            ' Because the socket is non-blocking, Receive throws at once when no datagram is
            ' waiting; the loop swallows that and retries after 5 ms, so this is polling.
            publisher.Client.Blocking = False
        End Sub
        Public Function 开始监听() As Boolean
            '监听开始后执行
            '监听传入的UDPclient
            '如果成功此时会保持执行状态直到被停止
            Try
                监听线程.IsBackground = True
                监听线程.Start()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
        Private Sub 线程()
            Do
                '进入线程后执行
                Try
                    Dim data As Byte() = publisher.Receive(ep) '防止网络延迟卡死，放在线程里
                    Dim s As String = Encoding.UTF8.GetString(data) '如果整段话发完了，还有一些字节在缓冲区生成不出一个字符，那么UTF8自动可把没生成的字节保存待下一组填充
                    ' Handlers run on the listener thread, not on the thread that called 开始监听.
                    RaiseEvent 接收到内容(s, ep)
                    '引发接收到了内容，抛出内容和IP地址+端口地址
                Catch ex As Exception
                End Try
                Threading.Thread.Sleep(5)
            Loop
        End Sub
        Public Function 发送回复内容(内容 As String, IPEndPoints As IPEndPoint) As Boolean
            Try
                '接收到信息需要顺向顺向回复，所以需要传入接收到内容时返回的IP端口地址
                Dim data As Byte() = Encoding.UTF8.GetBytes(内容)
                publisher.Send(data, data.Length, IPEndPoints)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
        Public Function 断开UDP连接() As Boolean
            Try
                ' Closing the socket first makes any further Receive in the loop fail before the
                ' thread is stopped.
                publisher.Close()
                监听线程.Abort()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class
    Public Class 客户端
        ''' <summary>
        ''' Port 0 lets the operating system pick any free local port.
        ''' </summary>
        Dim publisher As UdpClient = New UdpClient(0)
        Dim ep As IPEndPoint = New IPEndPoint(IPAddress.Any, 0)
        Public Sub New(连接地址 As String, 端口 As Integer)
            ' Connect is not inside a Try, so an unresolvable host throws from the constructor.
            publisher.Connect(连接地址, 端口) '发送前先建立连接
        End Sub
        Public Function 发送内容(内容 As String) As Boolean
            '客户端不需要开始线程监听别人发过来的信息
            Try
                Dim data As Byte() = Encoding.UTF8.GetBytes(内容)
                publisher.Send(data, data.Length) '发送的端口可以和server的连接端口就是ip端口不一样，一样也可以
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
        ''' <summary>
        ''' The client socket stays blocking with no timeout set, so this call waits until a
        ''' datagram arrives.
        ''' </summary>
        Public Function 接收回复内容() As String
            '手动接收信息
            Try
                '接收命令，ep有地址和端口号
                '=====接收的话，ep是多少都没关系的
                Dim data As Byte() = publisher.Receive(ep)
                Return Encoding.UTF8.GetString(data)
            Catch ex As Exception
                '没收到返回空字符
                Return ""
            End Try
        End Function
        Public Function 断开UDP连接() As Boolean
            Try
                publisher.Close()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class
End Module
End Namespace
