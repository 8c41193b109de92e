' Holds server settings, a per-request wrapper and small helper types for the CalteVia server.
' 配置ws keeps a list-ready entry type for a remote endpoint (IP, port, name, enabled flag) and two
' Boolean settings stored in private fields. 连接请求 wraps one HttpListenerContext: read-only
' properties expose request details, and write-only properties collect reply settings into Friend
' fields that other code in the assembly reads. When _listenerContext is Nothing, the getters
' return Nothing or "" and the send methods do nothing, so the context must be assigned before
' use. 错误信息 carries an error code or message, and Map holds one key/value pair.
Imports System.Linq
Imports System.Text
Imports System.Net
Imports System.Net.Sockets
Imports System.Net.Mail
Imports System.Net.Mime
Imports System.IO
Imports System.Web.HttpUtility
Imports System.Web
Imports System
Imports System.Drawing

Namespace ZENRILIN
Partial Public Class CalteVia

#Region "配置"
    Partial Public NotInheritable Class 配置ws

        Private _enableIpWhitelist As Boolean
        Private _enableAuthentication As Boolean


        ''' <summary>
        ''' An endpoint entry; every constructor leaves it enabled unless the four-argument overload
        ''' passes False.
        ''' </summary>
        Public Class 从站

            Public Sub New()
                启用 = True
            End Sub

            Public Sub New(_IP As String, _端口 As Integer)
                IP地址 = _IP
                端口 = _端口
                启用 = True
            End Sub

            Public Sub New(_IP As String, _端口 As Integer, _名称 As String)
                IP地址 = _IP
                端口 = _端口
                名称 = _名称
                启用 = True
            End Sub

            Public Sub New(_IP As String, _端口 As Integer, _名称 As String, _启用 As Boolean)
                IP地址 = _IP
                端口 = _端口
                名称 = _名称
                启用 = _启用
            End Sub

            Public IP地址 As String
            Public 端口 As Integer
            Public 名称 As String

            Public 启用 As Boolean

        End Class

        ''' <summary>
        ''' 默认为true，监听模式下，程序出现运行错误时返回错误信息（其实可以理解为你的回调函数中出现代码错误时）
        ''' </summary>
        <System.ComponentModel.DefaultValue(True)>
        Public Property 出现错误时返回错误信息 As Boolean
            Set(value As Boolean)
                ' The value is stored in _enableIpWhitelist, the field this property both writes
                ' and reads.
                _enableIpWhitelist = value

            End Set
            Get
                Return _enableIpWhitelist
            End Get
        End Property


        ''' <summary>
        ''' 默认为false，如果开启，将会添加一个主页面，输入如 类名?任意参数  的形式，会直接映射到对象的同名方法上
        ''' </summary>
        <System.ComponentModel.DefaultValue(False)>
        Public Property 使用类名作为Url节点 As Boolean
            Set(value As Boolean)
                ' Backed by _enableAuthentication; nothing else in this class reads that field.
                _enableAuthentication = value
            End Set
            Get
                Return _enableAuthentication
            End Get
        End Property

    End Class

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)>
    <System.ComponentModel.Browsable(False)>
    Public NotInheritable Class 连接请求

        ''' <summary>
        ''' Starts with a 200 status, connection allowed, an empty reply, no redirect and UTF-8
        ''' output; _requestType keeps its enum default until it is assigned elsewhere.
        ''' </summary>
        Public Sub New()
            _listenerContext = Nothing
            _allowConnection = True
            _responseMessage = ""
            _redirectUrl = ""
            _statusCode = 200
            _fullUrl = ""
            _responseSent = False
            _encoding = Encoding.UTF8
        End Sub

        ''' <summary>
        ''' 返回byte数据且关闭连接
        ''' </summary>
        Public Sub 返回数据给客户端并关闭连接(返回数据 As Byte())

            If _listenerContext Is Nothing Then Return

            ' Writes the whole array in one call, then closes the output stream, which ends the
            ' HTTP response.
            _listenerContext.Response.OutputStream.Write(返回数据, 0, 返回数据.Count())
            _listenerContext.Response.OutputStream.Close()
            ' The flag is set only after a successful write and close; if Write throws,
            ' _responseSent stays False.
            _responseSent = True

        End Sub
        ''' <summary>
        ''' 返回字符串且关闭连接
        ''' </summary>
        Public Sub 返回字符串给客户端并关闭连接(返回字符串 As String)

            If _listenerContext Is Nothing Then Return

            Dim buffer As Byte()

            ' The string is encoded with _encoding (UTF-8 by default), so the byte count can
            ' exceed the character count: "你好" becomes 6 bytes.
            buffer = _encoding.GetBytes(返回字符串)

            _listenerContext.Response.OutputStream.Write(buffer, 0, buffer.Count())
            _listenerContext.Response.OutputStream.Close()

            _responseSent = True
        End Sub

        ''' <summary>
        ''' 请求的URL地址；示例：http://localhost:6580/?goods/update
        ''' </summary>
        Public ReadOnly Property 请求的URL As String
            Get
                Dim url As String
                Dim len As Integer
                url = _fullUrl

                url = url.Replace("", "/")

                len = url.IndexOf("//") + 2

                ' If there is no "//", IndexOf gives -1 and len is 1, so the whole string is kept.
                ' If there is no "/" after the host, len becomes 0 and the whole string is kept as
                ' well.
                If len >= 2 Then
                    len = url.IndexOf("/", len) + 1
                Else
                    len = 0
                End If

                url = url.Substring(len)

                Return url

            End Get
        End Property
        ''' <summary>
        ''' 请求的完整URL地址；示例：http://localhost:6580/?goods/update
        ''' </summary>
        Public ReadOnly Property 请求的完整URL As String
            Get
                Return _fullUrl
            End Get
        End Property
        ''' <summary>
        ''' 客户页面发回来的Cookies信息
        ''' </summary>
        Public ReadOnly Property Cookies As System.Net.CookieCollection
            Get

                If _listenerContext Is Nothing Then Return Nothing
                Return _listenerContext.Request.Cookies

            End Get
        End Property
        ''' <summary>
        ''' 客户页面发回来的http-header头信息
        ''' </summary>
        Public ReadOnly Property Headers As System.Net.WebHeaderCollection
            Get

                If _listenerContext Is Nothing Then Return Nothing
                Return _listenerContext.Request.Headers

            End Get
        End Property
        ''' <summary>
        ''' 如果未经修改，该值等于封装请求的接口数据，请勿修改，请仅使用它来达到查看内部属性的目的
        ''' </summary>
        Public ReadOnly Property 当前会话上下文 As System.Net.HttpListenerContext
            Get
                Return _listenerContext
            End Get
        End Property
        ''' <summary>
        ''' 请仅查看，请勿修改
        ''' </summary>
        Friend _listenerContext As System.Net.HttpListenerContext

        ''' <summary>
        ''' 请求类型：如 GET POST PUT DELETE 等
        ''' </summary>
        Public ReadOnly Property 请求类型 As ZENRILIN.网络.请求类型
            Get
                ' Read from the Friend field _requestType, which the constructor never sets.
                Return _requestType
            End Get
        End Property

        ''' <summary>
        ''' Post等发送过来的数据，或者Get形式下的参数（？a=b&c=d）
        ''' </summary>
        Private Function ReadRequestBody() As String
            If _listenerContext Is Nothing Then Return Nothing

            ' Reads the entire request body as text with StreamReader's default encoding, not
            ' _encoding. Closing the reader also closes the request input stream, so the body can
            ' be read only once.
            Dim sr = New StreamReader(_listenerContext.Request.InputStream)
            Dim text As String = sr.ReadToEnd()
            sr.Close()

            Return text

        End Function
        ''' <summary>
        ''' 浏览器信息，如果是Android请求的话，可能显示 null 或者 Apache-HttpClient/UNAVAILABLE (java 1.4)（例如）
        ''' </summary>
        Public ReadOnly Property 浏览器信息 As String
            Get

                If _listenerContext Is Nothing Then
                    Return ""
                End If

                Return _listenerContext.Request.UserAgent

            End Get
        End Property
        ''' <summary>
        ''' 客户端的IP
        ''' </summary>
        Public ReadOnly Property IP As String
            Get

                If _listenerContext Is Nothing Then Return ""

                Return _listenerContext.Request.RemoteEndPoint.ToString.Split(":"c)(0)

            End Get
        End Property
        ''' <summary>
        ''' 客户端的端口
        ''' </summary>
        Public ReadOnly Property 端口 As String
            Get

                If _listenerContext Is Nothing Then Return ""

                ' The second piece of the same split: 51234 in the example above.
                Return _listenerContext.Request.RemoteEndPoint.ToString.Split(":"c)(1)


            End Get
        End Property
        ''' <summary>
        ''' 可以禁止客户端与服务器素所谓【订阅】关系，默认为允许，仅供回调函数中使用
        ''' </summary>
        Public WriteOnly Property 允许连接 As Boolean
            Set(value As Boolean)
                _allowConnection = value
            End Set
        End Property
        ''' <summary>
        ''' 设置返回信息（不要有任何输入，直接设置，返回的时候直接返回此参数），默认为空白
        ''' </summary>
        Public WriteOnly Property 返回信息 As String
            Set(value As String)
                _responseMessage = value
            End Set
        End Property
        ''' <summary>
        ''' 设置跳转地址
        ''' </summary>
        Public WriteOnly Property 重定向URL As String
            Set(value As String)
                _redirectUrl = value
            End Set
        End Property
        ''' <summary>
        ''' 设置返回http标识，请注意不是错误标识，成功的话保持默认的 200（可以考虑404，505，304，500，502，503），默认为200
        ''' </summary>
        Public WriteOnly Property 返回状态标识 As Integer
            Set(value As Integer)
                _statusCode = value
            End Set
        End Property

        ''' <summary>
        ''' These Friend fields hold the state that the write-only properties set and the send
        ''' methods update. They are readable anywhere in the assembly.
        ''' </summary>
        Friend _allowConnection As Boolean
        Friend _responseMessage As String
        Friend _responseSent As Boolean
        Friend _redirectUrl As String
        Friend _statusCode As Integer
        Friend _requestType As ZENRILIN.网络.请求类型
        Friend _fullUrl As String
        Friend _encoding As Encoding


    End Class

#End Region

#Region "错误信息"
    Public NotInheritable Class 错误信息

        ''' <summary>
        ''' Returns an empty string when the object was built from an error code, because only the
        ''' string constructor stores a message.
        ''' </summary>
        Public ReadOnly Property Message As String
            Get
                Return _message2
            End Get
        End Property
        Friend _errorCode As CalteVia.错误代码
        Friend _message2 As String

        Public Sub New(错误编号 As CalteVia.错误代码)
            _errorCode = 错误编号
            _message2 = ""
        End Sub
        Public Sub New(错误信息 As String)
            ' A free-text error always gets the code CODE_XXXX.
            _errorCode = CalteVia.错误代码.CODE_XXXX
            _message2 = 错误信息
        End Sub

        Friend Enum 提示类型
            Information
            Warning
            [Error]
        End Enum

        ''' <summary>
        ''' Writes an exception to the server's log, under its 提示类型.
        ''' </summary>
        Friend Shared Sub 写出(ex As Exception, Optional 类型 As 提示类型 = 提示类型.Error)
            ' The exception's full ToString text, including the stack trace, is passed as the log
            ' message, and the enum name ("Information", "Warning" or "Error") is passed as the
            ' category.
            WriteLog(ex.ToString(), "", 类型.ToString(), Nothing)
        End Sub
    End Class
#End Region

#Region "Map"
    Partial Friend Class Map
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Stores the pair in Key2 and Value2. The parameterless constructor leaves both unset.
        ''' </summary>
        Public Sub New(key As String, value As String)
            Key2 = key : Value2 = value
        End Sub
    End Class
#End Region

End Class
End Namespace
