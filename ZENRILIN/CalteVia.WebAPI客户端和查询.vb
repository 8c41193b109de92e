Imports System.ComponentModel
Imports System.Net

Namespace ZENRILIN
Partial Public Class CalteVia

    Partial Friend Class Map
        Public Key2 As Object
        Public Value2 As Object

        Sub New(ByVal b As String)
            ' Only text that contains "#!" is split, so without it both Key2 and Value2 stay
            ' Nothing.
            If b.Contains("#!") Then
                Me.Key2 = b.Substring(0, b.IndexOf("#!"))
                ' Value2 starts right after the first "#!". For example, "a#!b" gives Key2 "a" and
                ' Value2 "b".
                Me.Value2 = b.Substring(b.IndexOf("#!") + 2)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' 表示客户端API请求及可使用的内置函数的对象
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Always)>
    <Browsable(False)>
    Public NotInheritable Class WebAPI客户端

        ''' <summary>
        ''' 表示客户端请求的全部Http上请求求的信息
        ''' </summary>
        Friend _context As HttpListenerContext

        ''' <summary>
        ''' 表示当前请求的API节点路径
        ''' </summary>
        Friend _nodePath As String = ""

        ''' <summary>
        ''' 表示当前请求的API名称
        ''' </summary>
        Friend _apiName As String = ""

        ''' <summary>
        ''' 表示请求中的POST数据
        ''' </summary>
        Public ReadOnly Property POST数据 As Byte()
            Get
                ' The internal array itself is returned, so a caller that changes its bytes
                ' changes the stored POST data.
                Return _postData
            End Get
        End Property
        Friend _postData As Byte()

        ''' <summary>
        ''' The token the client sent in its Authorization header; "" without a context.
        ''' </summary>
        Friend ReadOnly Property 令牌 As String
            Get
                If _context Is Nothing Then Return ""
                Return _context.Request.Headers(HttpRequestHeader.Authorization)
            End Get
        End Property


        ''' <summary>
        ''' 用于清除时效令牌，使得时效令牌在数据库中被删除
        ''' </summary>
        Public Sub 清除时效令牌()
            运行SQL(数据库连接(Me), "CALL API_VFY_TKN_EXPR(@el1);")
        End Sub

        ''' <summary>
        ''' 自定义发生的错认息
        ''' </summary>
        ''' <param name="错误编号">指定一个统一代码指示错误信息的类型</param>
        Public Sub 设置错误信息(ByVal 错误编号 As 错误代码)
            ' Each call replaces any earlier error, so only the last one set is kept.
            _errorInfo = New 错误信息(错误编号)
        End Sub
        Friend _errorInfo As 错误信息

        Public Sub 设置错误信息(ByVal 错误信息 As String)
            _errorInfo = New 错误信息(错误信息)
        End Sub

        ''' <summary>
        ''' 获取API请求的名称
        ''' </summary>
        Public ReadOnly Property API名称 As String
            Get
                Return _apiName
            End Get
        End Property

        ''' <summary>
        ''' 获取API请求的节点路径
        ''' </summary>
        Public ReadOnly Property 节点路径 As String
            Get
                Return _nodePath
            End Get
        End Property


        ''' <summary>
        ''' 获取Cookie集合
        ''' </summary>
        Public ReadOnly Property Cookies As System.Net.CookieCollection
            Get
                ' Without a context this returns Nothing, not an empty collection, so callers must
                ' check for Nothing.
                If Not _context Is Nothing Then Return _context.Request.Cookies
                Return Nothing
            End Get
        End Property


        ''' <summary>
        ''' 获取Http请求的附加标头集合
        ''' </summary>
        Public ReadOnly Property Headers As WebHeaderCollection
            Get
                ' Without a context this returns Nothing, while 浏览器信息, IP and 端口 return "" in the
                ' same case.
                If Not _context Is Nothing Then Return _context.Request.Headers
                Return Nothing
            End Get
        End Property


        ''' <summary>
        ''' 获取WebAPI客户端的请求上下文
        ''' </summary>
        Public ReadOnly Property 当前会话上下文 As HttpListenerContext
            Get
                Return _context
            End Get
        End Property

        Friend _requestType As 网络.请求类型
        Public ReadOnly Property 请求类型 As 网络.请求类型
            Get
                Return _requestType
            End Get
        End Property

        ''' <summary>
        ''' 获取CalteVia客户端使用的浏览器信息
        ''' </summary>
        Public ReadOnly Property 浏览器信息 As String
            Get
                If Not _context Is Nothing Then Return _context.Request.UserAgent
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' 获取HTTP请求者的主机地址
        ''' </summary>
        Public ReadOnly Property IP As String
            Get
                If _context Is Nothing Then Return ""
                Return _context.Request.RemoteEndPoint.Address.ToString
            End Get
        End Property

        Public ReadOnly Property 端口 As String
            Get
                If Not _context Is Nothing Then
                    Return _context.Request.RemoteEndPoint.Port.ToString
                Else
                    Return ""
                End If
            End Get
        End Property

    End Class

    ''' <summary>
    ''' <para>非集合API方法中所有使用的参数均为本对象</para>
    ''' <para>如果API方法是集合方法,则为必选参数,必须在本类型中包含该参数,否则行为将不可预期</para>
    ''' </summary>
    Public Class 查询
        ''' <summary>
        ''' 表示普通参数的指定结构
        ''' </summary>
        Public Class 参数
            ''' <summary>
            ''' 获取参数名称.此属性为API方法检索参数时必须使用的名称,尽量不要指定"限定的东西名称"以外的字符
            ''' </summary>
            Public ReadOnly Property 名称 As String
                Get
                    Return _parameterName
                End Get
            End Property
            ''' <summary>
            ''' 获取参数的值,此属性指定的值应与API方法检索参数时指定的类型相对应
            ''' </summary>
            Public ReadOnly Property 值 As Object
                Get
                    Return _parameterValue
                End Get
            End Property
            Friend _parameterName As String
            Friend _parameterValue As Object

            ''' <summary>
            ''' 表示普通参数的指定结构
            ''' </summary>
            Sub New()

            End Sub

            ''' <summary>
            ''' 初始化参数名称的参数类对象
            ''' </summary>
            ''' <param name="参数名称">参数名称,尽量不要指定"限定的东西名称"以外的字符</param>
            Sub New(ByVal 参数名称 As String)
                _parameterName = 参数名称
            End Sub

            ''' <summary>
            ''' 初始化具有参数名称和值的参数类对象
            ''' </summary>
            ''' <param name="参数名称">参数名称,尽量不要指定"限定的东西名称"以外的字符</param>
            ''' <param name="参数值">参数的值</param>
            Sub New(ByVal 参数名称 As String, ByVal 参数值 As Object)
                _parameterName = 参数名称
                _parameterValue = 参数值
            End Sub

            ''' <summary>
            ''' A parameter from one "名称=值" piece of a request body, split at the first "=" as
            ''' ParseQuery does; a piece without "=" has an empty name. Nothing for blank text.
            ''' </summary>
            Friend Shared Function 从文本(文本 As String) As 参数
                If 文本 Is Nothing OrElse Len(Trim(文本)) = 0 Then Return Nothing
                If Not 文本.Contains("=") Then Return New 参数("", 文本)
                Return New 参数(Trim(文本.Substring(0, 文本.IndexOf("="))), 文本.Substring(文本.IndexOf("=") + 1))
            End Function

            ''' <summary>
            ''' 返回参数的值
            ''' </summary>
            Overloads Function ToString() As Object
                ' Called through a 参数 reference this returns the raw value, which may not be a
                ' String. Called through an Object reference, the inherited ToString runs instead.
                Return _parameterValue
            End Function

        End Class

        Friend _apiMethodInfo As APIMehods = Nothing

        ''' <summary>
        ''' 表示API方法的名称
        ''' </summary>
        Public API方法名称 As String

        ''' <summary>
        ''' 表示API方法请求时需要提供的参数
        ''' </summary>
        Public 参数列表() As 参数 = {}

        ''' <summary>
        ''' 表示API方法请求时需要提供的参数
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' 初始化API方法名称的参数类对象
        ''' </summary>
        ''' <param name="_API方法名称">API方法名称,E.G.会话.登入 类似格式</param>
        Public Sub New(ByVal _API方法名称 As String)
            API方法名称 = _API方法名称
        End Sub

        ''' <summary>
        ''' 初始化API方法名称和方法所需的参数的查询对象
        ''' </summary>
        ''' <param name="_API方法名称">API方法名称,E.G.会话.登入 类似格式</param>
        ''' <param name="_参数">要与API方法名称关联的参数</param>
        Public Sub New(ByVal _API方法名称 As String,
                       ByVal _参数 As 参数)
            API方法名称 = _API方法名称
            参数列表 = {_参数}
        End Sub

        ''' <summary>
        ''' 初始化API方法名称和方法所需的参数的查询对象
        ''' </summary>
        ''' <param name="_API方法名称">API方法名称,E.G.会话.登入 类似格式</param>
        ''' <param name="_参数">要与API方法名称关联的参数数组</param>
        Public Sub New(ByVal _API方法名称 As String,
                       ByVal _参数() As 参数)
            ' The caller's array is kept, not copied, so later changes to it also show in 参数列表.
            API方法名称 = _API方法名称
            参数列表 = _参数
        End Sub

        ''' <summary>
        ''' 返回API方法名称
        ''' </summary>
        ''' <returns>返回API方法名称</returns>
        Public Overrides Function ToString() As String
            ' The "#!" suffix is the same separator that Map looks for. For example, "会话.登入"
            ' becomes "会话.登入#!".
            Return API方法名称 & "#!"
        End Function

    End Class


    Partial Friend Class APIMehods
        Friend TargetType As System.Type
        Friend _cacheValue
        Friend Tag

    End Class

End Class
End Namespace
