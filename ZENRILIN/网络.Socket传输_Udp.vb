Imports System.Net
Imports System.Net.Sockets

Namespace ZENRILIN.网络

    ''' <summary>
    ''' HTTP 请求的方法; 无 = 不认识的方法, 其他 = 没有方法
    ''' </summary>
    Public Enum 请求类型
        [GET]
        POST
        HEAD
        PUT
        DELETE
        OPTIONS
        TRACE
        CONNECT
        无
        其他
    End Enum

    Partial Public Class Socket传输_Udp
        ''' <summary>
        ''' UDP 客户端 (CalteVia 的 UDP 通道): 监听一个端口, 每个数据报引发一次 收到数据, 用 发送 回复发送方
        ''' </summary>
        Public Class 客户端
            Private _socket As UdpClient

            ''' <summary>数据报的字节, 发送方 (发送 用它回复), 通道编号 (监听的端口)</summary>
            Public Event 收到数据(数据 As Byte(), 客户端标识 As String, 通道编号 As Integer)

            ''' <summary>
            ''' Closing any earlier socket first lets a second call move to a new port without
            ''' leaving the old one bound.
            ''' </summary>
            Public Sub 开始监听(端口 As Integer)
                停止监听()
                _socket = New UdpClient(端口)
                ' The socket is passed as the callback state, so 接收 keeps using the socket it
                ' started on even after _socket is replaced.
                _socket.BeginReceive(AddressOf 接收, _socket)
            End Sub

            Public Sub 停止监听()
                If _socket IsNot Nothing Then _socket.Close()
                _socket = Nothing
            End Sub

            Public Sub 发送(数据 As Byte(), 客户端标识 As String)
                Dim i = 客户端标识.LastIndexOf(":"c)
                _socket.Send(数据, 数据.Length, New IPEndPoint(IPAddress.Parse(客户端标识.Substring(0, i)), CInt(客户端标识.Substring(i + 1))))
            End Sub

            Private Sub 接收(ar As IAsyncResult)
                Dim socket = DirectCast(ar.AsyncState, UdpClient)
                Dim 来源 As IPEndPoint = Nothing
                Dim 数据 As Byte()
                Try
                    数据 = socket.EndReceive(ar, 来源)
                    ' Starting the next receive before raising 收到数据 keeps datagrams coming while a
                    ' handler runs, so handlers can overlap on different threads.
                    socket.BeginReceive(AddressOf 接收, socket)
                Catch ex As ObjectDisposedException
                    Return ' 停止监听 closed the socket
                End Try
                RaiseEvent 收到数据(数据, 来源.ToString(), CType(socket.Client.LocalEndPoint, IPEndPoint).Port)
            End Sub
        End Class
    End Class

End Namespace
