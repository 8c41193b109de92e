' Members of CalteVia that its files call and that none of them holds: the HTTP request loop
' (MyResult, 处理队列), the start-up steps (初始化环境, 初始化API), the log, the run state and the
' statistics readers, written from their callers.
Imports System.Collections.Concurrent
Imports System.Data
Imports System.Drawing.Imaging
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports System.Web.Script.Serialization

Namespace ZENRILIN
    Partial Public Class CalteVia

        ''' <summary>
        ''' Joins class and method in the names 执行方法 takes ("方法路径，类名+.方法名").
        ''' </summary>
        Private Const Api类名分隔符 As String = "."

#Region "请求队列"
        Private ReadOnly _requestQueue As New BlockingCollection(Of HttpListenerContext)

        ''' <summary>
        ''' 启动服务 hands the listener here: each call takes one request into the queue and waits
        ''' for the next. Once the listener stops, EndGetContext throws and the waiting ends.
        ''' </summary>
        Private Sub MyResult(结果 As IAsyncResult)
            Dim 监听器 = DirectCast(结果.AsyncState, HttpListener)
            Try
                Dim 上下文 = 监听器.EndGetContext(结果)
                监听器.BeginGetContext(AddressOf MyResult, 监听器)
                _requestQueue.Add(上下文)
            Catch ex As Exception
                If 监听器.IsListening Then RaiseEvent 遇到错误(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Answers the queued requests one after another while the listener it was started with
        ''' listens.
        ''' </summary>
        Private Sub 处理队列()
            Dim 监听器 = _httpListener
            Do While 监听器 IsNot Nothing AndAlso 监听器.IsListening
                Dim 上下文 As HttpListenerContext = Nothing
                If _requestQueue.TryTake(上下文, 100) Then 处理请求(上下文)
            Loop
        End Sub

        ''' <summary>
        ''' One request: its body becomes the client's POST数据, ParseRequest names the method and
        ''' its arguments, HandleApiRequest runs it; bytes go back as they are, text as it is, any
        ''' other value as JSON.
        ''' </summary>
        Private Sub 处理请求(上下文 As HttpListenerContext)
            Try
                Dim 客户端 As New WebAPI客户端 With {._context = 上下文, ._requestType = ParseHttpMethod(上下文)}
                If 配置.允许跨域访问 Then 上下文.Response.AppendHeader("Access-Control-Allow-Origin", "*")
                Using 正文 As New MemoryStream
                    上下文.Request.InputStream.CopyTo(正文)
                    客户端._postData = 正文.ToArray()
                End Using
                Dim 请求 As 查询 = ParseRequest(上下文)
                Dim 返回 As Object = Nothing
                If 请求 IsNot Nothing Then
                    客户端._apiName = 请求.API方法名称
                    HandleApiRequest(客户端, 请求, 返回)
                End If
                If TypeOf 返回 Is Byte() Then
                    WriteBinaryResponse(DirectCast(返回, Byte()), 上下文)
                ElseIf 返回 Is Nothing OrElse TypeOf 返回 Is String Then
                    WriteTextResponse(CStr(返回), 上下文)
                Else
                    WriteTextResponse(New JavaScriptSerializer().Serialize(返回), 上下文)
                End If
            Catch ex As Exception
                RaiseEvent 遇到错误(ex)
                上下文.Response.Abort()
            End Try
        End Sub
#End Region

#Region "初始化"
        ''' <summary>
        ''' Error texts, the token lists and their cleaner; done once, before the first start.
        ''' </summary>
        Private Sub 初始化环境()
            Try
                RegisterErrorDescriptions()
            Catch ex As Exception
                ' Each description passes a Replace whose text is hidden (""), which throws; the
                ' error texts then stay at 错误信息内容's fallback.
                WriteException(ex)
            End Try
            令牌系统.初始化()
            配置.已初始化环境 = True
        End Sub

        ''' <summary>
        ''' The [WebAPI] classes and their methods, then the [自动WebAPI] properties of the objects
        ''' in 自动属性列表.
        ''' </summary>
        Private Sub 初始化API()
            BuildApiList()
            RegisterWebApis()
        End Sub

        ''' <summary>
        ''' Called when 启用请求重定向 is switched off. No redirect runs in the files (从站列表 is
        ''' never forwarded to), so there is nothing to stop.
        ''' </summary>
        Friend Sub StopRedirect()
        End Sub
#End Region

#Region "运行状态与统计"
        Friend Enum 状态
            已停止
            已启动
        End Enum

        ''' <summary>
        ''' The service's run state as 调用统计数据 and the statistics readers test it.
        ''' </summary>
        Friend NotInheritable Class 服务状态
            Private ReadOnly _server As CalteVia
            Friend Sub New(server As CalteVia)
                _server = server
            End Sub
            Friend ReadOnly Property 当前状态 As 状态
                Get
                    Return If(_server.监听状态, 状态.已启动, 状态.已停止)
                End Get
            End Property
        End Class

        Friend ReadOnly Property 核心计数器 As 服务状态
            Get
                Return New 服务状态(Me)
            End Get
        End Property

        ''' <summary>
        ''' Takes the calls counted so far into the statistics list, one entry per method.
        ''' </summary>
        Private Sub 统计应答()
            _statistics.Clear()
            For Each api In _webApis
                For Each m In api._methods
                    _statistics.Add(New 统计KeyValue(api._routePath, m.Method.Name, m.LastCallTicks, m.ParameterNames))
                Next
            Next
        End Sub

        ''' <summary>
        ''' The count the statistics list holds under 键; 0 when it holds none.
        ''' </summary>
        Private Function ReadSettingValue(键 As String) As Long
            For Each s In _statistics
                If s.Key = 键 Then Return s.Value
            Next
            Return 0
        End Function
#End Region

#Region "日志"
        Friend Shared Sub WriteLog(消息 As String, 标题 As String, 分类 As String, 详情 As Object)
            Trace.WriteLine(消息, 分类)
        End Sub

        Private Shared Sub WriteException(ex As Exception)
            WriteLog(ex.ToString(), "", NameOf(CalteVia), Nothing)
        End Sub
#End Region

#Region "数据库"
        ''' <summary>
        ''' The database of the token procedures (WebAPI客户端.清除时效令牌): the connection string
        ''' named "CalteVia" in the host program's config file, through the provider it names.
        ''' </summary>
        Friend Shared Function 数据库连接(客户端 As WebAPI客户端) As Common.DbConnection
            Dim 设置 = Global.System.Configuration.ConfigurationManager.ConnectionStrings(NameOf(CalteVia))
            If 设置 Is Nothing Then Throw New InvalidOperationException(NameOf(数据库连接))
            Dim 连接 = Common.DbProviderFactories.GetFactory(设置.ProviderName).CreateConnection()
            连接.ConnectionString = 设置.ConnectionString
            Return 连接
        End Function

        Friend Shared Sub 运行SQL(连接 As Common.DbConnection, SQL As String)
            Using 连接
                连接.Open()
                Using 命令 = 连接.CreateCommand()
                    命令.CommandText = SQL
                    命令.ExecuteNonQuery()
                End Using
            End Using
        End Sub
#End Region

#Region "请求与返回的数据"
        ''' <summary>
        ''' The body the client sent, as text in 编码.
        ''' </summary>
        Private Shared Function 读取请求文本(编码 As Text.Encoding, 客户端 As WebAPI客户端) As String
            If 客户端.POST数据 Is Nothing Then Return ""
            Return 编码.GetString(客户端.POST数据)
        End Function

        ''' <summary>
        ''' The value after 名称 and 前缀 in 文本, up to 后缀 or the end; "" when 名称 is absent.
        ''' </summary>
        Private Shared Function P_获取GET或POST值(名称 As String, 前缀 As String, 后缀 As String, 文本 As String) As String
            Dim i = 文本.IndexOf(名称 & 前缀)
            If i < 0 Then Return ""
            Dim 值 = 文本.Substring(i + (名称 & 前缀).Length)
            Dim j = If(后缀.Length = 0, -1, 值.IndexOf(后缀))
            Return If(j < 0, 值, 值.Substring(0, j))
        End Function

        ''' <summary>
        ''' Undoes 神扩展.压缩Bytes数组 (GZip), as 解包 needs.
        ''' </summary>
        Private Shared Function 解压数据(数据 As Byte()) As Byte()
            Return ZENRILIN.神扩展.神扩展.GZip解压缩_Byte数组(数据)
        End Function

        ''' <summary>
        ''' An image a method returns, as the Base64 text of its PNG.
        ''' </summary>
        Private Shared Function 图像输出(图像 As Image) As String
            Using 流 As New MemoryStream
                图像.Save(流, ImageFormat.Png)
                Return Convert.ToBase64String(流.ToArray())
            End Using
        End Function
#End Region

        Partial Public NotInheritable Class 配置ws
            ''' <summary>UDP服务端口 of the server (CalteVia.UDP服务端口 clamps it).</summary>
            Public Property UDP服务端口 As Integer
            ''' <summary>Set once 初始化环境 has run; 启动服务 then skips it.</summary>
            Public Property 已初始化环境 As Boolean
            ''' <summary>执行方法(节点名称, …) searches only the node of that name.</summary>
            Public Property 匹配节点名称 As Boolean
            ''' <summary>Requests must carry append_token= (ReadRequestPath).</summary>
            Public Property 是否必须使用Token As Boolean
        End Class

        Partial Public NotInheritable Class 令牌系统
            ' The token texts' separators and the key token's header name are not in the files
            ' (hidden strings); they stay empty.
            Friend Shared ReadOnly 新令牌分割符 As String = String.Empty
            Friend Shared ReadOnly 令牌分割符 As String = String.Empty
            Friend Shared ReadOnly 令牌起始符 As String = String.Empty
            Friend Shared ReadOnly 令牌结束符 As String = String.Empty
            Friend Shared ReadOnly 解码后断点 As String = String.Empty
            Friend Shared ReadOnly 新请求头标准_令牌KEY As String = String.Empty

            Friend NotInheritable Class 头
                Friend Const Authorization As String = "Authorization"
                Friend Shared ReadOnly Token As String = 新请求头标准_令牌KEY
            End Class

            Friend Enum 加密类型
                AES_128_CBC
            End Enum

            ''' <summary>
            ''' The time token's cipher: its key is not in the files, so nothing is decrypted and
            ''' the call fails.
            ''' </summary>
            Friend Shared Function 解密数据(密文 As String, 类型 As 加密类型) As Byte()
                Throw New NotSupportedException(NameOf(解密数据))
            End Function

            Partial Public Class DS时效令牌
                ''' <summary>
                ''' A token valid until 有效期至; 新建 gives it a group id of its own.
                ''' </summary>
                Friend Sub New(有效期至 As Date, 新建 As Boolean)
                    _有效期至 = 有效期至
                    If 新建 Then GroupId = Guid.NewGuid().ToString("N")
                End Sub
            End Class

            Partial Public Class DS密钥令牌
                ''' <summary>
                ''' A key token read from a request: unlike New(密钥) it does not add the key to the
                ''' accepted keys, so 有效() tells whether the server knows it.
                ''' </summary>
                Friend Sub New(密钥 As String, 已解析 As Boolean)
                    Key3 = Trim(密钥)
                    _Source = 生成令牌密文()
                End Sub
            End Class

            ''' <summary>
            ''' Token texts to bytes and back (DS时效令牌.ToBytes, 从Bytes创建).
            ''' </summary>
            Friend NotInheritable Class 令牌密钥交换盒
                Friend Shared Function OM序列化(值 As Object) As Byte()
                    Using 流 As New MemoryStream
                        Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(流, 值)
                        Return 流.ToArray()
                    End Using
                End Function

                Friend Shared Function OM反序列化(Of T)(数据 As Byte()) As T
                    Using 流 As New MemoryStream(数据)
                        Return DirectCast(New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Deserialize(流), T)
                    End Using
                End Function
            End Class
        End Class

        ''' <summary>
        ''' Text slices the key token's parser takes.
        ''' </summary>
        Friend NotInheritable Class HttpWebHelper
            ''' <summary>
            ''' The text between 起始 and the next 结束; 找不到时 when either is missing.
            ''' </summary>
            Friend Shared Function 取中间文本(文本 As String, 起始 As String, 结束 As String, 找不到时 As String, 区分大小写 As Boolean) As String
                Dim 比较 = If(区分大小写, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
                Dim i = 文本.IndexOf(起始, 比较)
                If i < 0 Then Return 找不到时
                i += 起始.Length
                Dim j = If(结束.Length = 0, 文本.Length, 文本.IndexOf(结束, i, 比较))
                If j < 0 Then Return 找不到时
                Return 文本.Substring(i, j - i)
            End Function

            ''' <summary>
            ''' The text before 断点, or all of it when 断点 is missing or empty.
            ''' </summary>
            Friend Shared Function 取左边文本(文本 As String, 断点 As String) As String
                Dim i = If(断点.Length = 0, -1, 文本.IndexOf(断点, StringComparison.Ordinal))
                Return If(i < 0, 文本, 文本.Substring(0, i))
            End Function
        End Class

    End Class

    ''' <summary>
    ''' The address the server reports as 外网IP地址 (CalteVia信息).
    ''' </summary>
    Friend NotInheritable Class NetworkTool
        Friend NotInheritable Class IP信息
            Friend 外网IP地址 As String
        End Class

        ''' <summary>
        ''' The first IPv4 address of an interface that is up and not a loopback; Nothing when
        ''' there is none. No outside service is asked, so behind NAT this is the inner address.
        ''' </summary>
        Friend Shared Function GetIP() As IP信息
            Dim 地址 = 首个IPv4地址(NetworkInterface.GetAllNetworkInterfaces().Where(Function(网卡) 网卡.OperationalStatus = OperationalStatus.Up AndAlso 网卡.NetworkInterfaceType <> NetworkInterfaceType.Loopback))
            Return If(地址 Is Nothing, Nothing, New IP信息 With {.外网IP地址 = 地址})
        End Function

        ''' <summary>
        ''' The first IPv4 address of the given interfaces, as text; Nothing when none has one (GetIP,
        ''' and 启动服务 on an adapter's name or index).
        ''' </summary>
        Friend Shared Function 首个IPv4地址(网卡 As IEnumerable(Of NetworkInterface)) As String
            Return (From 卡 In 网卡 From 地址 In 卡.GetIPProperties().UnicastAddresses Where 地址.Address.AddressFamily = AddressFamily.InterNetwork Select 地址文本 = 地址.Address.ToString()).FirstOrDefault()
        End Function
    End Class

    ''' <summary>
    ''' Text helpers the token classes call on their texts and bytes.
    ''' </summary>
    Friend Module CalteVia令牌扩展
        <Runtime.CompilerServices.Extension>
        Friend Function ParseToDSToken(密文 As String) As CalteVia.令牌系统.DS时效令牌
            Return CalteVia.令牌系统.DS时效令牌.解析时效令牌(密文)
        End Function

        <Runtime.CompilerServices.Extension>
        Friend Function MD5X32(文本 As String) As String
            Return 文件.MD5(文本, 文件.MD5格式.小写32位)
        End Function

        <Runtime.CompilerServices.Extension>
        Friend Function 为MD5签名(文本 As String, 格式 As 文件.MD5格式) As String
            Return 文件.MD5(文本, 格式)
        End Function

        <Runtime.CompilerServices.Extension>
        Friend Function 文本化(数据 As Byte()) As String
            Return Text.Encoding.UTF8.GetString(数据)
        End Function

        ''' <summary>The first 长度 characters of 文本.</summary>
        <Runtime.CompilerServices.Extension>
        Friend Function 提取字节(文本 As String, 长度 As Integer) As String
            Return 文本.Substring(0, 长度)
        End Function
    End Module
End Namespace
