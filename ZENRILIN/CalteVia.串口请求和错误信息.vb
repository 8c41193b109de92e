' Handles API requests that arrive on the serial port RS, and builds error texts from
' _errorDescriptions. HandleSerialData takes a received frame and may check and strip a CRC16
' tail. It splits the request into a name and a parameter, runs it through 执行方法, and sends the
' result back, optionally with a prefix and an appended CRC16. The two error functions look up a
' 错误代码 and return its text, either as a string or as bytes in a given encoding.
Imports System.Text
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports System.Web
Imports ZENRILIN.神扩展
Namespace ZENRILIN
Partial Public Class CalteVia

    Private Sub HandleSerialData(端口名 As String, 数据 As Byte()) Handles RS.收到数据
        ' A frame is ignored unless listening is on and the port exists and is open.
        If Not _isListening Then Return
        If RS.不存在 Then Return
        If Not RS.IsOpen Then Return
        Try
            If Encoding.UTF8.GetString(数据).ToUpper.包含("API", True) Then
                If 配置.UseCrc16Flag Then
                    ' When UseCrc16Flag is set, a frame that fails the CRC16 check gets no reply.
                    If Not 数据.CRC16校验 Then Return
                End If

                Dim 请求文本 As String = ""
                ' This setting is separate from UseCrc16Flag. It decides whether the last two
                ' bytes are dropped before decoding, and later whether a CRC16 is appended to the
                ' reply.
                Dim 附加校验 As Boolean = 配置.串口使用CRC16校验
                Select Case 附加校验
                    Case False
                        请求文本 = Encoding.UTF8.GetString(数据).Trim.Substring(9)
                    Case True
                        请求文本 = Encoding.UTF8.GetString(数据.提取(CUInt(数据.Length - 2)).数组).Trim.Substring(9)
                End Select

                Dim API名称 As String
                Dim API参数 As String = Nothing
                ' For "Name?x=1" the name is "Name" and the parameter is "x=1". Without "?" the
                ' parameter stays Nothing.
                If 请求文本.包含("?", True) Then
                    API名称 = 请求文本.取前("?")
                    API参数 = 请求文本.取后("?")
                Else
                    API名称 = 请求文本
                End If

                Dim 结果 As Object = 执行方法(API名称, API参数)
                ' A Nothing result means nothing is sent.
                If 结果 Is Nothing Then Return

                If 配置.串口使用CRC16校验 Then
                    If TypeOf 结果 Is Byte() Then
                        ' The configured prefix bytes go before the payload, and the CRC16 is
                        ' computed over the prefix and payload together.
                        If 配置.串口返回时添加前缀.存在 Then
                            Dim 发送列表 As New List(Of Byte)
                            发送列表.添加(配置.串口返回时添加前缀)
                            发送列表.添加(DirectCast(结果, Byte()))
                            RS.发送(追加CRC16校验(发送列表.数组, True))
                        Else
                            RS.发送(追加CRC16校验(Encoding.UTF8.GetBytes(结果.ToString), True))
                        End If
                    Else
                        ' A result that is not a byte array is sent as the UTF-8 bytes of its
                        ' ToString.
                        Dim 发送字节 As Byte() = Encoding.UTF8.GetBytes(结果.ToString)
                        If 配置.串口返回时添加前缀.存在 Then
                            Dim 发送列表 As New List(Of Byte)
                            发送列表.添加(配置.串口返回时添加前缀)
                            发送列表.添加(发送字节)
                            RS.发送(追加CRC16校验(发送列表.数组, True))
                        Else
                            RS.发送(追加CRC16校验(发送字节, True))
                        End If
                    End If
                Else
                    ' Without CRC16, a byte-array result is sent as is, with the prefix in front
                    ' if one is set.
                    If TypeOf 结果 Is Byte() Then
                        Dim 结果字节 As Byte() = DirectCast(结果, Byte())
                        If 配置.串口返回时添加前缀.存在 Then
                            Dim 发送列表 As New List(Of Byte)
                            发送列表.添加(配置.串口返回时添加前缀)
                            发送列表.添加(结果字节)
                            RS.发送(发送列表.数组)
                        Else
                            RS.发送(结果字节)
                        End If
                    Else
                        Dim 发送字节 As Byte() = Encoding.UTF8.GetBytes(结果.ToString)
                        If 配置.串口返回时添加前缀.存在 Then
                            Dim 发送列表 As New List(Of Byte)
                            发送列表.添加(配置.串口返回时添加前缀)
                            发送列表.添加(发送字节)
                            RS.发送(发送列表.数组)
                        Else
                            RS.发送(发送字节)
                        End If
                    End If
                End If
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' 获取API的错误信息内容
    ''' </summary>
    ''' <param name="错误信息编号">错误信息编号</param>
    ''' <param name="API名称">调用本函数的API名称</param>
    ''' <returns></returns>
    Public Shared Function 错误信息内容(错误信息编号 As 错误代码, Optional API名称 As String = Nothing) As String


        Try

            For Each item In _errorDescriptions

                ' The enum member's name is compared with each key. The reply is the name's first
                ' five characters followed by the trimmed description, with "{API}" replaced by
                ' API名称.
                If 错误信息编号.ToString = item.Key Then
                    Return $"{错误信息编号.ToString.Substring(0, 5)}{$"{item.Value.Replace("{API}", API名称)}".Trim}"
                End If
            Next
        Catch

        End Try
        ' Returned when no key matches, or when the lookup throws, for example on a member name
        ' shorter than five characters.
        Return "未知错误信息：错误代码已加密，需要解密后才能查询具体错误信息内容。"
    End Function

    ''' <summary>
    ''' 获取API的错误信息内容
    ''' </summary>
    ''' <param name="错误信息编号">错误信息编号</param>
    ''' <param name="Enc">使用Enc编码将文本编码为Byte()</param>
    ''' <param name="API名称">调用本函数的API名称</param>
    ''' <returns></returns>
    Public Shared Function 错误信息内容Bytes(错误信息编号 As 错误代码, Enc As Text.Encoding, Optional API名称 As String = Nothing) As Byte()


        Try

            For Each item In _errorDescriptions

                If 错误信息编号.ToString = item.Key Then
                    ' Same lookup as 错误信息内容, with the text encoded by Enc.
                    Return Enc.GetBytes($"{错误信息编号.ToString.Substring(0, 5)}{$"{item.Value.Replace("{API}", API名称)}".Trim}")
                End If
            Next
        Catch

        End Try
        ' The same fallback text as in 错误信息内容, encoded with Enc.
        Return Enc.GetBytes("未知错误信息：错误代码已加密，需要解密后才能查询具体错误信息内容。")
    End Function

End Class
End Namespace
