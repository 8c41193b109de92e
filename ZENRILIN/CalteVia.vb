' Holds the state of a partial server class: a configuration store, HTTP listener, UDP client,
' serial link, API route lists and statistics, several exposed through read-only properties. Both
' port setters clamp input to 1–65534. The UDP port is kept inside the configuration object, while
' the listen port lives in a field. Changing the listen port while the listener is running rebinds
' it at once. Events let the host supply access codes and verify client identity.
Imports System.Net
Imports System.Reflection
Imports System.Threading
Imports System.ComponentModel
Imports System.Text

Namespace ZENRILIN
Partial Public Class CalteVia

    Private _autoPropertyApi As 自动属性API

    ''' <summary>
    ''' 自动属性实例
    ''' </summary>
    Public ReadOnly Property 自动属性列表 As 自动属性API
        Get
            Return _autoPropertyApi
        End Get
    End Property

    Private _autoWebApis As List(Of 自动WebAPI)

    Private Function GetAutoWebApis() As List(Of 自动WebAPI)
        Return _autoWebApis
    End Function

    ''' <summary>
    ''' 请求访问权限事件将在客户端请求访问权限时引发,需要处理此事件并获取客户端的权限设置,并赋值到args.权限码属性中
    ''' </summary>
    Public Event 请求访问权限 As 请求访问权限EventHandler

    ''' <summary>
    ''' 当请求Token时,或访问被锁定要求验证时将触发此事件,需要先处理请求,并解析是否通过验证,最后转到OK方法,若失败,不用做任何处理
    ''' </summary>
    ''' <remarks>特殊表单Name=ArgsByte的键值将判定客户端发送的body为二进制流,body的值会被保存为ArgsByte的值,此时判定用户名密码授权方式为不通过</remarks>
    Public Event 验证身份 As 验证身份EventHandler

    ''' <summary>
    ''' UDP协议,负责监听指定端口,用于非HTTP5060类型的SIP、设备订阅与发布等使用
    ''' </summary>
    Private WithEvents UDP As 网络.Socket传输_Udp.客户端

    Private _serverInfo As CalteVia信息

    ''' <summary>
    ''' 服务端信息
    ''' </summary>
    Public ReadOnly Property 服务端信息 As CalteVia信息
        Get
            Return _serverInfo
        End Get
    End Property

    ''' <summary>
    ''' Shared, so every instance uses the same UTF-8 encoding.
    ''' </summary>
    Private Shared DefaultEncoding As Encoding = Encoding.UTF8
    Public ReadOnly 从站列表 As List(Of 配置ws.从站)
    Private ReadOnly _configFilePath As String
    Private ReadOnly _cipher As DS密法
    Private _configStore As 配置ws

    <TypeConverter(GetType(ConfigDesigner)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property 配置 As CalteVia.配置ws
        Get
            Return _configStore
        End Get
    End Property

    ''' <summary>
    ''' UDP服务端口,若要使用SIP设备注册等请求,必须先指定,否则将无法有效使用SIP注册等功能
    ''' </summary>
    Public Property UDP服务端口 As Integer
        Get
            ' Reads through 配置, so _configStore must be assigned before this property is used, or
            ' the member access throws NullReferenceException.
            Return 配置.UDP服务端口
        End Get
        Set(value As Integer)
            ' Example: 0 becomes 1, and 70000 or 65535 becomes 65534. Nothing is rejected.
            If value < 1 Then
                value = 1
                Console.WriteLine("")
            End If
            If value > 65534 Then
                value = 65534
                Console.WriteLine("")
            End If
            配置.UDP服务端口 = value
        End Set
    End Property

    ''' <summary>
    ''' Backs 绑定端口. Writing it directly skips both the clamping and the listener restart.
    ''' </summary>
    Friend Port As Integer
    Private _hostName As String

    ''' <summary>
    ''' WebAPI 监听端口
    ''' </summary>
    Public Property 绑定端口 As Integer
        Get
            Return Port
        End Get
        Set(value As Integer)
            If value < 1 Then
                value = 1
                Console.WriteLine("")
            End If
            If value > 65534 Then
                value = 65534
                Console.WriteLine("")
            End If
            Port = value
            ' The restart runs only if the listener exists and is already listening. Otherwise
            ' only Port changes.
            If _httpListener IsNot Nothing AndAlso _httpListener.IsListening Then
                _httpListener.Stop()
                ' Clearing first leaves exactly one prefix, so the old port stops being served.
                _httpListener.Prefixes.Clear()
                _httpListener.Prefixes.Add(String.Format("http{0}://+:{1}/", If(Me.配置.使用HTTPS前缀, "s", ""), Port))
                ' Blocks the calling thread for half a second between Stop and Start.
                Thread.Sleep(500)
                _httpListener.Start()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 收到客户端请求 进行拦截
    ''' </summary>
    Friend Event 收到客户端请求 As 收到客户端请求EventHandler
    ''' <summary>
    ''' 收到 WEB 或者 recvHttpAPIRequest回调 进行路由分发
    ''' </summary>
    Public Event 收到API请求 As 收到API请求EventHandler
    Public Event 收到客户端连接 As 收到客户端连接EventHandler

    Friend WithEvents RS As 串口通讯
    Private _httpListener As Net.HttpListener
    Private _maps As List(Of Map)
    ''' <summary>
    ''' 是否正在运行
    ''' </summary>
    Private _isListening As Boolean

    Private ReadOnly _webApis As List(Of WebAPI)
    Private _handlerMethod As Reflection.MethodInfo, _cachedValue As Object
    ''' <summary>
    ''' WebApi监听的线程
    ''' </summary>
    Private _workerThread As Thread
    Private _statistics As List(Of 统计KeyValue)
    ''' <summary>
    ''' Shared, so every CalteVia instance reads and writes the same dictionary.
    ''' </summary>
    Private Shared _errorDescriptions As New Dictionary(Of String, String)

End Class


End Namespace
