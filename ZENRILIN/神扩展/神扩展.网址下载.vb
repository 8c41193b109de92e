Imports System.Drawing.Drawing2D
Imports System.Net
Imports System.Text
Imports ZENRILIN.网络
Imports System.Net.Http
Imports System.Runtime.CompilerServices
Imports ZENRILIN.系统

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展


#Region "网络"

    ''' <summary>
    ''' Builds a new client with a 十秒 timeout, applies 传入设置(Chrome), turns on redirects, and adds
    ''' the query string only when parameters are given. For example, Url "u" with parameters "k=v"
    ''' and "n=1" requests "u?k=v&amp;n=1".
    ''' </summary>
    <MethodImpl(Global.System.Runtime.CompilerServices.MethodImplOptions.AggressiveInlining)>
    <Extension()>
    Public Function 从网址下载字节数组(
                      ByVal Url As String,
                      ParamArray 参数() As 请求参数) As Byte()
        Try
            ' Every call creates its own Http客户端, so settings made here, such as redirects or a
            ' proxy port, never carry over to another call.
            Dim 网络 = New Http客户端(十秒)
            网络.传入设置(Chrome)
            网络.允许自动重定向 = True : Url = If(参数 Is Nothing OrElse 参数.Length = 0, Url, $"{Url}?{参数.拼接为字符串}")
            Return 网络.下载数据(Url)
        Catch ex As Exception
            ' Every failure, including a bad Url, a timeout or a proxy error, comes back as
            ' Nothing, so callers must check for Nothing.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' This overload skips 传入设置(Chrome) and query parameters, and always sends cache-control:
    ''' no-cache.
    ''' </summary>
    <MethodImpl(Global.System.Runtime.CompilerServices.MethodImplOptions.AggressiveInlining)>
    <Extension()>
    Public Function 从网址下载字节数组(
                      ByVal Url As String,
                      Optional ByVal 读取超时 As Integer = 十秒,
                      Optional ByVal 不使用UserAgent As Boolean = False) As Byte()
        Try
            Dim Http = New Http客户端(读取超时)
            Http.不使用默认UA = 不使用UserAgent
            Http.请求头.Add("cache-control", "no-cache")
            Return Http.下载数据(Url)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Sets 默认编码 on the client and the user-agent switch. Unlike the other byte overloads, it does
    ''' not call 传入设置(Chrome), turn on redirects or add cache-control, so those stay at the client's
    ''' own defaults.
    ''' </summary>
    <MethodImpl(Global.System.Runtime.CompilerServices.MethodImplOptions.AggressiveInlining)>
    <Extension()>
    Public Function 从网址下载字节数组(
                       ByVal Url As String,
                       ByVal 编码 As Encoding,
                       Optional ByVal 读取超时 As Integer = 十秒,
                       Optional ByVal 不使用UserAgent As Boolean = False) As Byte()
        Try
            Dim Http = New Http客户端(读取超时)
            Http.默认编码 = 编码
            Http.不使用默认UA = 不使用UserAgent
            Return Http.下载数据(Url)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Same steps as the first overload, plus 设置代理端口(端口) before the download.
    ''' </summary>
    <MethodImpl(Global.System.Runtime.CompilerServices.MethodImplOptions.AggressiveInlining)>
    <Extension()>
    Public Function 从网址下载字节数组(
                      ByVal Url As String, ByVal 端口 As Integer,
                      ParamArray 参数() As 请求参数) As Byte()
        Try
            Dim 网络 = New Http客户端(十秒)
            网络.传入设置(Chrome) : 网络.设置代理端口(端口) : 网络.允许自动重定向 = True
            ' This test is the reverse of the one in the first overload, with the same result:
            ' parameters are appended only when the array is not Nothing and not empty. Otherwise
            ' Url is used unchanged.
            Dim Sql As String = If(参数 IsNot Nothing AndAlso 参数.Length > 0, $"{Url}?{参数.拼接为字符串}", Url)
            Return 网络.下载数据(Sql)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same as the port overload, except that the caller supplies the timeout instead of 十秒.
    ''' </summary>
    <MethodImpl(Global.System.Runtime.CompilerServices.MethodImplOptions.AggressiveInlining)>
    <Extension()>
    Public Function 从网址下载字节数组(
                      ByVal Url As String,
                      ByVal 端口 As Integer, ByVal 读取超时 As Integer,
                      ParamArray 参数() As 请求参数) As Byte()
        Try
            Dim 网络 = New Http客户端(读取超时)
            网络.传入设置(Chrome) : 网络.设置代理端口(端口) : 网络.允许自动重定向 = True
            Dim Sql As String = If(参数 IsNot Nothing AndAlso 参数.Length > 0, $"{Url}?{参数.拼接为字符串}", Url)
            Return 网络.下载数据(Sql)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' 追加到另外一个WebHeaderCollection。重复的会被覆盖
    ''' </summary>
    <MethodImpl(Global.System.Runtime.CompilerServices.MethodImplOptions.AggressiveInlining)>
    <Extension()>
    Public Sub 追加到(ByVal 源 As WebHeaderCollection, ByRef 目标 As WebHeaderCollection)
        Try
            ' If 源 is Nothing, reading Keys throws here and the outer Catch leaves 目标 unchanged.
            For Each Key As Object In 源.Keys
                ' The inner Try skips a header that 目标.Set rejects, so the remaining headers are
                ' still copied.
                Try
                    目标.Set(Key, 源.Item(Key))
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns text, not bytes. It sets the caller's encoding, turns on redirects and copies the
    ''' caller's headers, but it does not call 传入设置(Chrome).
    ''' </summary>
    <MethodImpl(Global.System.Runtime.CompilerServices.MethodImplOptions.AggressiveInlining)>
    <Extension()>
    Public Function 从网址下载字符串(
                      ByVal Url As String,
                      ByVal 编码 As Encoding, ByVal 读取超时 As Integer, ByVal Headers As Net.WebHeaderCollection,
                      ParamArray 参数() As 请求参数) As String
        Try
            Dim Http = New Http客户端(读取超时)
            ' VB identifiers are case-insensitive, so "http" here and in the With below is the
            ' same Http variable.
            Http.默认编码 = 编码 : http.允许自动重定向 = True
            Dim Sql As String = If(参数 Is Nothing OrElse 参数.Length = 0, Url, $"{Url}?{参数.拼接为字符串}")
            With http
                ' Headers may be Nothing. 追加到 then copies nothing and the request goes out without
                ' extra headers.
                Headers.追加到(.请求头)
                ' An exception from GET, as from any earlier step, is caught below and turned into
                ' Nothing, so a failed request cannot be told apart from a bad argument.
                Return .GET(Sql)
            End With
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Like the overload above, but with a fixed 十秒 timeout, 传入设置(Chrome) instead of a caller
    ''' encoding, and the same optional query string.
    ''' </summary>
    <MethodImpl(Global.System.Runtime.CompilerServices.MethodImplOptions.AggressiveInlining)>
    <Extension()>
    Public Function 从网址下载字符串(
                      ByVal Url As String,
                      ByVal Headers As Net.WebHeaderCollection,
                      ParamArray 参数() As 请求参数) As String
        Try
            Dim Http As New Http客户端(十秒)
            Http.传入设置(Chrome) : Http.允许自动重定向 = True
            Dim Sql As String = If(参数 IsNot Nothing AndAlso 参数.Length > 0, $"{Url}?{参数.拼接为字符串}", Url)
            With Http
                ' The headers are copied after 传入设置(Chrome). If that call has already put a header
                ' of the same name into 请求头, the caller's value replaces it, because 追加到 uses Set.
                Headers.追加到(.请求头)
                Return .GET(Sql)
            End With
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Takes no query parameters, so Url is requested exactly as given. It does not call
    ''' 传入设置(Chrome) or turn on redirects.
    ''' </summary>
    <MethodImpl(Global.System.Runtime.CompilerServices.MethodImplOptions.AggressiveInlining)>
    <Extension()>
    Public Function 从网址下载字符串(
                      ByVal Url As String, ByVal Headers As Net.WebHeaderCollection,
                      Optional ByVal 读取超时 As Integer = 十秒,
                      Optional ByVal 不使用UserAgent As Boolean = False) As String
        Try
            Dim 网络 = New Http客户端(读取超时)
            With 网络
                ' 不使用UserAgent is passed straight through, and its default of False leaves the
                ' client's user-agent behaviour unchanged.
                .不使用默认UA = 不使用UserAgent
                .请求头.Add("cache-control", "no-cache")
                ' The caller's headers are copied after the default cache-control, so a
                ' cache-control entry in Headers replaces no-cache.
                Headers.追加到(.请求头) : Return .GET(Url)
            End With
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
#End Region


End Module
End Namespace
