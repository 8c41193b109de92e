' Sets up a CalteVia instance with empty API, map, station and statistics lists, a UDP client, a
' cipher and a configuration store, and dispatches a call by name to registered web API methods.
' Both constructors do the same setup; the second also keeps the given identifier as the host
' name. 执行方法 parses the parameter string into a query, then searches each WebAPI's methods for a
' case-insensitive name match.
Imports System.IO.Ports
Imports System.Net.Sockets

Namespace ZENRILIN
Partial Public Class CalteVia
    Friend WithEvents _serialComm As 串口通讯
    Public Event 收到从站回应 As 收到从站回应EventHandler
    Public Event 完成重定向请求 As 完成重定向请求EventHandler
    Public Event 开始重定向请求 As 开始重定向请求EventHandler
Public Sub New()
            _autoPropertyApi = New 自动属性API
            _autoWebApis = New List(Of 自动WebAPI)
            udp = New 网络.Socket传输_Udp.客户端()
            _serverInfo = New CalteVia信息
            从站列表 = New List(Of 配置ws.从站)
            _cipher = New DS密法
            _configStore = New 配置ws(Me)
            Port = 20001
            _hostName = Nothing
            _maps = New List(Of Map)
            _isListening = False
            _webApis = New List(Of WebAPI)
            _handlerMethod = Nothing
            _cachedValue = Nothing
            _workerThread = Nothing
            _statistics = New List(Of 统计KeyValue)
            _configFilePath = AppDomain.CurrentDomain.BaseDirectory
            ' Inside a "Flies\" folder, the path is cut back to before its last occurrence and
            ' 统计应答 runs, so "C:\App\Flies\bin\" becomes "C:\App\"; otherwise the base directory is
            ' kept and 统计应答 is skipped.
            If _configFilePath.Contains("Flies\") Then
                _configFilePath = _configFilePath.Substring(0, _configFilePath.LastIndexOf("Flies\"))
                统计应答()
            End If
End Sub
Public Sub New(ByVal 标识符 As String)
            _autoPropertyApi = New 自动属性API
            _autoWebApis = New List(Of 自动WebAPI)
            udp = New 网络.Socket传输_Udp.客户端()
            _serverInfo = New CalteVia信息
            从站列表 = New List(Of 配置ws.从站)
            _cipher = New DS密法
            _configStore = New 配置ws(Me)
            Port = 20001
            _hostName = Nothing
            _maps = New List(Of Map)
            _isListening = False
            _webApis = New List(Of WebAPI)
            _handlerMethod = Nothing
            _cachedValue = Nothing
            _workerThread = Nothing

            _statistics = New List(Of 统计KeyValue)
            _hostName = 标识符
            _configFilePath = AppDomain.CurrentDomain.BaseDirectory
            If _configFilePath.Contains("Flies\") Then
                _configFilePath = _configFilePath.Substring(0, _configFilePath.LastIndexOf("Flies\"))
                统计应答()
            End If
        End Sub
Public Function 执行方法(ByVal 方法名 As String, ByVal 参数 As String) As Object
            Try
                Dim q As 查询 = ParseQuery(参数)
                ' A null parse result becomes an empty query, so the invoked method always gets an
                ' object.
                If q Is Nothing Then q = New 查询
            For i = 0 To _webApis.Count - 1
                Dim web = _webApis(i)
                For i2 = 0 To web._methods.Count - 1
                    Dim api = web._methods(i2)
                    ' Only the registered name is trimmed, so an incoming "Run " does not match
                    ' "Run".
                    If api.Method.Name.Trim.ToLower = 方法名.ToLower Then
                        Try
                            If Me.配置.启用调用统计 Then
                                ' The counter rises only when call statistics are enabled.
                                api.LastCallTicks += 1
                            End If
                            执行方法 = Me.InvokeApiMethod(api, q)
                            Return 执行方法
                        Catch ex As Exception
                        End Try
                    End If
                Next
                Next
                执行方法 = Nothing
                Return 执行方法
            Catch ex As Exception
                ' Catches failures outside the per-method try, such as query parsing.
                WriteLog(ex.ToString, "", "序列化出错", Nothing)
            End Try
            Return Nothing
End Function
End Class
End Namespace
