' Provides helpers that fetch a URL as text or bytes through the 网络.Http客户端 wrapper, plus
' file-reading and small string helpers. Each download overload builds a new client with a read
' timeout, sets its encoding and its 禁止自动跳转 flag, and copies the caller's headers into its
' RequestHeaders. Some overloads then append query parameters before calling 下载字符串 or 下载字节. Any
' exception is swallowed and turned into Nothing, so callers must test the result for Nothing
' rather than catch errors. Text reading delegates to 文件.ReadToEnd with either the caller's
' encoding or Encoding.Default.
Namespace ZENRILIN.神扩展
Partial Public Module 神扩展


    ''' <summary>
    ''' 从网址下载数据，失败返回null。
    ''' </summary>
    ''' <param name="Url">网址</param>
    ''' <param name="编码">编码</param>
    ''' <param name="Headers">请求头</param>
    ''' <param name="读取超时">超时时间，单位为毫秒</param>
    Public Function 从网址下载字符串(Url As String, 编码 As System.Text.Encoding, Headers As Net.WebHeaderCollection, Optional 读取超时 As Integer = 十秒, Optional 不使用UserAgent As Boolean = False) As String

        ' The bare Catch covers everything inside the Try, including client construction, header
        ' copying and the request itself, so every failure becomes the same Nothing result.
        Try
            ' The 不使用UserAgent argument is what sets 禁止自动跳转; no separate user-agent setting is
            ' made here.
            With New 网络.Http客户端(读取超时) With _
                {.编码 = 编码, .禁止自动跳转 = 不使用UserAgent}

                复制请求头(Headers, .RequestHeaders)

                Return .下载字符串(Url)

            End With
        Catch
            ' A caller cannot tell a timeout apart from a bad URL or a header error, because all
            ' of them arrive here.
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' 从网址下载字节数据，失败返回null。
    ''' </summary>
    ''' <param name="Url">网址</param>
    ''' <param name="编码">编码</param>
    ''' <param name="Headers">请求头</param>
    ''' <param name="读取超时">超时时间，单位为毫秒</param>
    ''' <param name="参数">键值对数组集合</param>
    Public Function 从网址下载字节数组(Url As String, 编码 As System.Text.Encoding, Headers As Net.WebHeaderCollection, 读取超时 As Integer, 不使用UserAgent As Boolean, ParamArray 参数 As 请求参数()) As Byte()

        Try
            With New 网络.Http客户端(读取超时) With _
                {.编码 = 编码, .禁止自动跳转 = 不使用UserAgent}

                复制请求头(Headers, .RequestHeaders)

                Dim 地址 As String
                地址 = Url
                If 参数 IsNot Nothing AndAlso 参数.Length > 0 Then 地址 = String.Format("{0}?{1}", Url, 转为URL参数(参数))

                Return .下载字节(地址)

            End With
        Catch
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' 从网址下载字节数据，失败返回null。
    ''' </summary>
    ''' <param name="Url">网址</param>
    ''' <param name="编码">编码</param>
    ''' <param name="Headers">请求头</param>
    ''' <param name="读取超时">超时时间，单位为毫秒</param>
    ''' <param name="参数">URL参数</param>
    Public Function 从网址下载字节数组(Url As String, 编码 As System.Text.Encoding, Headers As Net.WebHeaderCollection, 读取超时 As Integer, ParamArray 参数 As 请求参数()) As Byte()

        Try
            ' Unlike the overload above, this one always sets 禁止自动跳转 to True instead of taking it
            ' from a parameter.
            With New 网络.Http客户端(读取超时) With _
                {.编码 = 编码, .禁止自动跳转 = True}

                复制请求头(Headers, .RequestHeaders)

                Dim 地址 As String
                地址 = Url
                If 参数 IsNot Nothing AndAlso 参数.Length > 0 Then 地址 = String.Format("{0}?{1}", Url, 转为URL参数(参数))

                Return .下载字节(地址)

            End With
        Catch
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' 从网址下载字节数据，失败返回null。
    ''' </summary>
    ''' <param name="Url">网址</param>
    ''' <param name="Headers">请求头</param>
    ''' <param name="参数">键值对数组集合</param>
    Public Function 从网址下载字节数组(Url As String, Headers As Net.WebHeaderCollection, ParamArray 参数 As 请求参数()) As Byte()

        Try
            ' Timeout, encoding and 禁止自动跳转 are all fixed here: 十秒, System.Text.Encoding.Default
            ' and True.
            With New 网络.Http客户端(十秒) With _
                {.编码 = System.Text.Encoding.Default, .禁止自动跳转 = True}

                复制请求头(Headers, .RequestHeaders)

                Dim 地址 As String
                地址 = Url
                If 参数 IsNot Nothing AndAlso 参数.Length > 0 Then 地址 = String.Format("{0}?{1}", Url, 转为URL参数(参数))

                Return .下载字节(地址)

            End With
        Catch
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' 从网址下载字节数据，失败返回null。
    ''' </summary>
    ''' <param name="Url">网址</param>
    ''' <param name="Headers">请求头</param>
    Public Function 从网址下载字节数组(Url As String, Headers As Net.WebHeaderCollection, Optional 读取超时 As Integer = 十秒, Optional 不使用UserAgent As Boolean = False) As Byte()

        Try
            ' 编码 is never assigned in this overload, so the client keeps whatever default encoding
            ' it has.
            With New 网络.Http客户端(读取超时) With _
                {.禁止自动跳转 = 不使用UserAgent}

                复制请求头(Headers, .RequestHeaders)

                Return .下载字节(Url)

            End With
        Catch
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' 从网址下载字节数据，失败返回null。
    ''' </summary>
    ''' <param name="Url">网址</param>
    ''' <param name="编码">编码</param>
    ''' <param name="Headers">请求头</param>
    Public Function 从网址下载字节数组(Url As String, 编码 As System.Text.Encoding, Headers As Net.WebHeaderCollection, Optional 读取超时 As Integer = 十秒, Optional 不使用UserAgent As Boolean = False) As Byte()

        Try
            ' The encoding is passed to the client even though the raw bytes are returned
            ' undecoded.
            With New 网络.Http客户端(读取超时) With _
                {.编码 = 编码, .禁止自动跳转 = 不使用UserAgent}

                复制请求头(Headers, .RequestHeaders)

                Return .下载字节(Url)

            End With
        Catch
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' 从网址下载数据，失败返回null。
    ''' </summary>
    ''' <param name="Url">网址</param>
    ''' <param name="端口">端口地址</param>
    ''' <param name="Headers">请求头</param>
    ''' <param name="参数">键值对数组集合</param>
    Public Function 从网址下载字节数组(Url As String, 端口 As Integer, Headers As Net.WebHeaderCollection, ParamArray 参数 As 请求参数()) As Byte()

        Try
            ' The port goes to the client's 端口 property rather than into the URL string. How the
            ' client combines the two is decided by Http客户端.
            With New 网络.Http客户端(十秒) With _
                {.编码 = System.Text.Encoding.Default, .端口 = 端口, .禁止自动跳转 = True}

                复制请求头(Headers, .RequestHeaders)

                Dim 地址 As String
                地址 = Url
                If 参数 IsNot Nothing AndAlso 参数.Length > 0 Then 地址 = String.Format("{0}?{1}", Url, 转为URL参数(参数))

                Return .下载字节(地址)

            End With
        Catch
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' 从网址下载数据，失败返回null。
    ''' </summary>
    ''' <param name="Url">网址</param>
    ''' <param name="端口">端口地址</param>
    ''' <param name="Headers">请求头</param>
    ''' <param name="参数">键值对数组集合</param>
    Public Function 从网址下载字节数组(Url As String, 端口 As Integer, Headers As Net.WebHeaderCollection, 读取超时 As Integer, ParamArray 参数 As 请求参数()) As Byte()

        Try
            ' This matches the previous port overload except that the timeout comes from the
            ' caller instead of being fixed at 十秒.
            With New 网络.Http客户端(读取超时) With _
                {.编码 = System.Text.Encoding.Default, .端口 = 端口, .禁止自动跳转 = True}

                复制请求头(Headers, .RequestHeaders)

                Dim 地址 As String
                地址 = Url

                If 参数 IsNot Nothing AndAlso 参数.Length > 0 Then 地址 = String.Format("{0}?{1}", Url, 转为URL参数(参数))

                Return .下载字节(地址)

            End With
        Catch
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' 从指定的文件读取文本,失败返回Nothing
    ''' </summary>
    ''' <param name="文件路径">要读取的文本文件所在的文件路径</param>
    ''' <param name="编码">指定打开文件的文本的编码
    ''' <para>如果当前文本是Unicode的,请设为System.Text.Encoding.Unicode</para></param>
    Public Function 读取文本文件(文件路径 As String, 编码 As System.Text.Encoding) As String

        ' Any failure handling, including the Nothing result the summary promises, is provided by
        ' 文件.ReadToEnd rather than by this wrapper.
        Return 文件.ReadToEnd(文件路径, 编码)

    End Function


    ''' <summary>
    ''' 从指定的文件读取文本,失败返回Nothing,使用ANSI编码
    ''' <para>此重载使用默认的ANSI编码</para>
    ''' </summary>
    ''' <param name="文件路径">要读取的文本文件所在的文件路径</param>
    Public Function 读取文本文件(文件路径 As String) As String

        ' Encoding.Default is the system ANSI code page on .NET Framework but UTF-8 on .NET Core,
        ' so the decoded text depends on the runtime.
        Return 文件.ReadToEnd(文件路径, System.Text.Encoding.Default)

    End Function

    ''' <summary>
    ''' 当对象为空时, 返回内容 S
    ''' </summary>
    ''' <param name="S">可能是空的内容</param>
    ''' <param name="当对象为空时返回内容">当为空时返回的内容</param>
    Public Function 为空时返回(S As String, 当对象为空时返回内容 As String) As String

        ' Only Nothing triggers the fallback; an empty but non-Nothing string is returned
        ' unchanged.
        If S Is Nothing Then Return 当对象为空时返回内容

        Return S

    End Function

    ''' <summary>
    ''' 判断字符串中是否含有另一个字符串
    ''' <para>若包括返回True, 否则返回False</para>
    ''' </summary>
    ''' <param name="S">被查找的字符串</param>
    ''' <param name="要查找的字符串">要在主字符串中查找的字符串</param>
    ''' <param name="忽略大小写">是否忽略大小写</param>
    <Runtime.CompilerServices.Extension>
    Public Function 包含(S As String, 要查找的字符串 As String, Optional 忽略大小写 As Boolean = True) As Boolean

        ' The check is delegated to the 带 extension. Because 忽略大小写 defaults to True, a plain call
        ' compares without regard to case.
        Return S.带(要查找的字符串, 忽略大小写)

    End Function

End Module
End Namespace
