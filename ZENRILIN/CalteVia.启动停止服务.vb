' Starts and stops the HTTP listener of CalteVia and its optional UDP listener, and reads the path
' part of incoming request URLs. The three 启动服务 overloads share one sequence. They clear _maps,
' run 初始化环境 and 初始化API when 配置 says the environment is not yet initialized, and bind a new
' HttpListener to a prefix for all hosts, for one address or adapter name, or for an adapter
' index. They then start it, start UDP when UDP服务端口 is positive, hand accepts to MyResult, set
' _isListening, raise 监听已启动 and run 处理队列 on a task. 停止服务 reverses the HTTP and UDP parts.
Imports System.Net
Imports System.Net.NetworkInformation
Imports ZENRILIN.CalteVia
Imports System.IO

Namespace ZENRILIN
Partial Public Class CalteVia
#Region "事件处理"
#End Region
#Region "队列"
#End Region
#Region "开始监听"
    Public Sub 启动服务()
        _isListening = False
        _maps.Clear()
        Me._autoWebApis.Clear()
        GC.Collect()
        ' RS takes the serial port from 配置 on each start, before any listener work.
        Me.RS = Me.配置.SerialPort
        Try
            If _httpListener Is Nothing Then
                _httpListener = New System.Net.HttpListener()
            End If
            If _httpListener IsNot Nothing Then
                Try
                    If Not Me.配置.已初始化环境 Then
                        Me.初始化环境()
                        Me.初始化API()
                    End If
                    ' A fresh listener replaces the existing one on every start, so prefixes from
                    ' an earlier start are not carried over.
                    _httpListener = Nothing
                    _httpListener = New System.Net.HttpListener()
                    _httpListener.Prefixes.Add(String.Format("http{0}://+:{1}/", If(Me.配置.使用HTTPS前缀, "s", ""), Port))
                    _httpListener.IgnoreWriteExceptions = True
                    _httpListener.Start()
                    If UDP服务端口 > 0 Then UDP.开始监听(UDP服务端口)
                    ' Only the first request is accepted here, with the listener itself passed as
                    ' async state to MyResult.
                    _httpListener.BeginGetContext(AddressOf MyResult, _httpListener)
                    _isListening = True
                    RaiseEvent 监听已启动()
                    ' Queue processing starts only after the listener and UDP are running and the
                    ' event has fired; a throw before this point leaves it unstarted.
                    Task.Factory.StartNew(New Action(AddressOf 处理队列))
                Catch ex As Exception
                    Throw ex
                End Try
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub 启动服务(指定网卡名称或IP地址 As String)
        Dim hostIP As String
        Try
            _isListening = False
            _maps.Clear()
            GC.Collect()
            hostIP = 指定网卡名称或IP地址
            If Not String.IsNullOrEmpty(hostIP) Then
                hostIP = Trim(hostIP)
                ' An adapter name gives that adapter's first IPv4 address, or Nothing when none has it.
                If Not IPAddress.TryParse(hostIP, Nothing) Then hostIP = NetworkTool.首个IPv4地址(NetworkInterface.GetAllNetworkInterfaces().Where(Function(网卡) 网卡.Name = hostIP))
            End If
            ' A null argument also ends here, as does an adapter name that yields no IPv4 address.
            If hostIP Is Nothing Then
                Throw New Exception("未找到指定的网卡")
            End If
            If _httpListener Is Nothing Then
                _httpListener = New System.Net.HttpListener()
            End If
            If _httpListener IsNot Nothing Then
                Try
                    If Not Me.配置.已初始化环境 Then
                        Me.初始化环境()
                        Me.初始化API()
                    End If
                    _httpListener = Nothing
                    _httpListener = New System.Net.HttpListener()
                    _httpListener.Prefixes.Add(String.Format("http{0}://{2}:{1}/", If(Me.配置.使用HTTPS前缀, "s", ""), Port, hostIP))
                    _httpListener.IgnoreWriteExceptions = True
                    _httpListener.Start()
                    If UDP服务端口 > 0 Then UDP.开始监听(UDP服务端口)
                    _httpListener.BeginGetContext(AddressOf MyResult, _httpListener)
                    _isListening = True
                    RaiseEvent 监听已启动()
                    Task.Factory.StartNew(New Action(AddressOf 处理队列))
                Catch ex As Exception
                    Throw ex
                End Try
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub 启动服务(指定网卡索引 As Integer)
        Dim hostIP As String
        Try
            _maps.Clear()
            GC.Collect()
            ' Skip then Take(1) selects at most one adapter; an index past the adapter count gives
            ' an empty sequence, and a negative index skips nothing, so the first adapter is used.
            hostIP = NetworkTool.首个IPv4地址(NetworkInterface.GetAllNetworkInterfaces().Skip(指定网卡索引).Take(1))
            If hostIP Is Nothing Then
                Throw New Exception("未找到指定的网卡")
            End If
            ' Trimming here only affects addresses returned by 首个IPv4地址; the check above has
            ' already rejected Nothing.
            hostIP = Trim(hostIP)
            If _httpListener Is Nothing Then
                _httpListener = New System.Net.HttpListener()
            End If
            If _httpListener IsNot Nothing Then
                Try
                    If Not Me.配置.已初始化环境 Then
                        Me.初始化环境()
                        Me.初始化API()
                    End If
                    _httpListener = Nothing
                    _httpListener = New System.Net.HttpListener()
                    _httpListener.Prefixes.Add(String.Format("http{0}://{2}:{1}/", If(Me.配置.使用HTTPS前缀, "s", ""), Port, hostIP))
                    _httpListener.IgnoreWriteExceptions = True
                    _httpListener.Start()
                    If UDP服务端口 > 0 Then UDP.开始监听(UDP服务端口)
                    _httpListener.BeginGetContext(AddressOf MyResult, _httpListener)
                    _isListening = True
                    RaiseEvent 监听已启动()
                    Task.Factory.StartNew(New Action(AddressOf 处理队列))
                Catch ex As Exception
                    Throw ex
                End Try
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub 停止服务()
        If _httpListener Is Nothing Then
        Else
            Try
                ' Stop failures are reported through 遇到错误 instead of thrown, so the UDP stop below
                ' always runs.
                _httpListener.Stop()
            Catch ex As Exception
                RaiseEvent 遇到错误(ex)
            End Try
        End If
        UDP.停止监听()
    End Sub
#End Region
#Region "解码和编码"
    Private Function ReadRequestPath(ByVal context As HttpListenerContext) As String
        Dim path As String
        path = String.Format("{0}/", context.Request.Url.GetLeftPart(UriPartial.Authority))
        path = context.Request.Url.ToString().Substring(path.Length)
        If Me.配置.是否必须使用Token Then
            If path.Contains("append_token=") Then
                ' When a token is required, the result is everything after the first
                ' "append_token="; "api/x?append_token=abc" becomes "abc".
                path = path.Substring(path.IndexOf("append_token=") + "append_token=".Length)
            End If
        Else
            If path.Contains("append_token=") Then
                ' When tokens are not required, a URL carrying the marker returns Nothing, which
                ' callers must handle as a rejected path.
                Return Nothing
            End If
        End If
        Return path
    End Function
#End Region
End Class
End Namespace
