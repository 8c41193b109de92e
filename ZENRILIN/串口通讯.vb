Imports System.IO.Ports

Namespace ZENRILIN
    ''' <summary>
    ''' 串口通讯: 一个串口, 收到的数据以事件交出, 发送字节
    ''' </summary>
    Public Class 串口通讯

        ''' <summary>
        ''' 串口收到一批数据 (端口名, 数据)
        ''' </summary>
        Public Event 收到数据(端口名 As String, 数据 As Byte())

        ''' <summary>
        ''' This class never opens or closes the port; the caller does.
        ''' </summary>
        Public ReadOnly 端口 As SerialPort

        Public Sub New(端口 As SerialPort)
            Me.端口 = 端口
            ' The handler is attached once here and never removed; SerialPort raises DataReceived
            ' on a worker thread, so 收到数据 handlers run off the UI thread.
            AddHandler 端口.DataReceived, AddressOf OnDataReceived
        End Sub

        Public ReadOnly Property IsOpen As Boolean
            Get
                Return 端口.IsOpen
            End Get
        End Property

        Public Sub 发送(数据 As Byte())
            端口.Write(数据, 0, 数据.Length)
        End Sub

        Private Sub OnDataReceived(sender As Object, e As SerialDataReceivedEventArgs)
            Dim n = 端口.BytesToRead
            ' The event can fire after the bytes were already read, leaving nothing to take.
            If n <= 0 Then Return
            Dim 数据(n - 1) As Byte
            n = 端口.Read(数据, 0, n)
            ' Read may return fewer bytes than asked; for example, 10 available but 6 read shrinks
            ' the array to 6.
            If n < 数据.Length Then ReDim Preserve 数据(n - 1)
            RaiseEvent 收到数据(端口.PortName, 数据)
        End Sub

        ''' <summary>
        ''' 串口的配置, 在串口配置窗口的属性表中编辑
        ''' </summary>
        Public Class 配置信息
            Public Property 端口名 As String
            Public Property 波特率 As Integer = 9600
            Public Property 数据位 As Integer = 8
            Public Property 校验位 As Parity = Parity.None
            Public Property 停止位s As StopBits = StopBits.One
            ''' <summary>
            ''' InfiniteTimeout makes a read wait with no limit.
            ''' </summary>
            Public Property 超时 As Integer = SerialPort.InfiniteTimeout
            Public Property 编码s As Text.Encoding = Text.Encoding.ASCII
            Public Property RTS As Boolean
            Public Property DTR As Boolean
        End Class

    End Class
End Namespace
