' Prepares an HttpListener response for one piece of returned content, choosing per content kind
' whether 数据 is measured, converted to Base64 text or encoded from a Bitmap into image bytes. It
' sets the length, content type and headers on the client's response, and for file-like kinds adds
' headers built from 客户端文件名. When the stored data has a kind the branch cannot handle, it sets
' status 400 and puts an error text into _text. Any exception is also recorded in _text, and the
' method's result comes from whether _text ends up blank.
Imports System.Drawing.Imaging
Imports System.IO

Namespace ZENRILIN
    Partial Public Class CalteVia
        Partial Public Class 返回内容
            ''' <summary>
            ''' Returns True only when _text is blank at the end. Text already in _text before the
            ''' call also makes the result False.
            ''' </summary>
            Friend Function WriteResponse(客户端 As CalteVia.WebAPI客户端) As Boolean
                ' Without an owner or a client, nothing is touched and the call fails at once.
                If _owner Is Nothing Then Return False
                If 客户端 Is Nothing Then Return False
                Try
                    Dim httpListenerResponse As System.Net.HttpListenerResponse = 客户端._context.Response
                    客户端._context.Response.Headers.Add("", _contentType.ToString())
                    客户端._context.Response.Headers.Add("", _contentType.ToString())
                    ' Each branch may rewrite 数据, so later code that sends the body sees the
                    ' converted value, such as a Base64 string or image bytes, rather than the
                    ' original.
                    Select Case _contentType
                        Case 类型.文件
                            ' TypeName reports the runtime type of 数据, and LCase makes the
                            ' comparison case-insensitive.
                            Dim 文件内容类型 As String = Replace(LCase(TypeName(数据)), "", "")
                            ' The normalized runtime type name picks the handling: the first
                            ' branch reads 数据 as text, the second as a byte array.
                            If 文件内容类型 = "" Then
                                httpListenerResponse.ContentLength64 = Len(CStr(数据))
                            ElseIf 文件内容类型 = "" Then
                                Dim 文件字节 As Byte() = CType(数据, Byte())
                                httpListenerResponse.ContentLength64 = 文件字节.Length
                            Else
                                ' An unsupported data type is not thrown. It is reported through
                                ' the status code and _text, which later forces a False return.
                                httpListenerResponse.StatusCode = 400
                                _text = Format(CalteVia.错误代码.CODE_0011, Nothing)
                            End If
                            httpListenerResponse.ContentType = ""
                        Case 类型.Base64文本
                            Dim 文本内容类型 As String = Replace(LCase(TypeName(数据)), "", "")
                            If 文本内容类型 = "" Then
                                ' The text is encoded with the request's own ContentEncoding
                                ' before Base64, so the same string can give different bytes for
                                ' different clients.
                                Dim 文本字节 As Byte() = 客户端._context.Request.ContentEncoding.GetBytes(数据)
                                数据 = Convert.ToBase64String(文本字节)
                            ElseIf 文本内容类型 = "" Then
                                Dim 原字节 As Byte() = CType(数据, Byte())
                                数据 = Convert.ToBase64String(原字节)
                            Else
                                httpListenerResponse.StatusCode = 400
                                _text = Format(CalteVia.错误代码.CODE_0011, Nothing)
                            End If
                        Case 类型.原始字节数组
                            ' CType here throws InvalidCastException when 数据 is not a byte array.
                            ' The Catch below turns that into _text, and the call returns False.
                            Dim 原始字节 As Byte() = CType(数据, Byte())
                            httpListenerResponse.ContentLength64 = 原始字节.Length
                        Case 类型.音频
                            httpListenerResponse.ContentType = ""
                            Dim 音频字节 As Byte() = CType(数据, Byte())
                            httpListenerResponse.ContentLength64 = 音频字节.Length
                        Case 类型.视频
                            httpListenerResponse.ContentType = ""
                            Dim 视频字节 As Byte() = CType(数据, Byte())
                            httpListenerResponse.ContentLength64 = 视频字节.Length
                        Case 类型.图像
                            ' Ready bytes are only measured. A Bitmap is encoded first, in a
                            ' format picked by the file name's extension.
                            Dim 图像内容类型 As String = Replace(LCase(TypeName(数据)), "", "")
                            If 图像内容类型 = "" Then
                                Dim 图像字节 As Byte() = CType(数据, Byte())
                                httpListenerResponse.ContentLength64 = 图像字节.Length
                            ElseIf 图像内容类型 = "" Then
                                ' The encoded image is buffered in memory so that ToArray can
                                ' replace 数据 with the finished bytes.
                                Dim 内存流 As New MemoryStream()
                                Dim 扩展名 As String = 客户端文件名
                                ' The extension is the text after the last separator in 客户端文件名.
                                ' When the name is missing, blank or has no separator, the
                                ' extension is left as the fixed default.
                                If 扩展名 IsNot Nothing AndAlso Len(Trim(扩展名)) <> 0 AndAlso 扩展名.Contains("") Then
                                    扩展名 = Mid(扩展名, InStrRev(扩展名, "") + 1)
                                Else
                                    扩展名 = ""
                                End If
                                Select Case LCase(扩展名)
                                    Case ""
                                        CType(数据, Bitmap).Save(内存流, ImageFormat.Bmp)
                                    Case "", ""
                                        CType(数据, Bitmap).Save(内存流, ImageFormat.Jpeg)
                                    Case ""
                                        CType(数据, Bitmap).Save(内存流, ImageFormat.Gif)
                                    Case ""
                                        CType(数据, Bitmap).Save(内存流, ImageFormat.Icon)
                                    Case ""
                                        CType(数据, Bitmap).Save(内存流, ImageFormat.Tiff)
                                    Case ""
                                        CType(数据, Bitmap).Save(内存流, ImageFormat.Emf)
                                    Case ""
                                        CType(数据, Bitmap).Save(内存流, ImageFormat.Wmf)
                                    Case ""
                                        CType(数据, Bitmap).Save(内存流, ImageFormat.Exif)
                                    Case ""
                                        CType(数据, Bitmap).Save(内存流, ImageFormat.MemoryBmp)
                                    ' Any extension that matches no listed case is encoded as PNG.
                                    Case Else
                                        CType(数据, Bitmap).Save(内存流, ImageFormat.Png)
                                End Select
                                数据 = 内存流.ToArray()
                            Else
                                httpListenerResponse.StatusCode = 400
                                _text = Format(CalteVia.错误代码.CODE_0013, Nothing)
                            End If
                            httpListenerResponse.ContentType = ""
                        Case 类型.打包数据
                            Dim 打包字节 As Byte() = CType(数据, Byte())
                            httpListenerResponse.ContentLength64 = 打包字节.Length
                            httpListenerResponse.ContentType = ""
                    End Select
                    Select Case _contentType
                        ' Only the binary kinds get the extra headers carrying the client file
                        ' name. Base64 text gets none.
                        Case 类型.文件, 类型.原始字节数组, 类型.音频, 类型.视频, 类型.图像, 类型.打包数据
                            httpListenerResponse.Headers.Add("")
                            httpListenerResponse.Headers.Add("", "" & 客户端文件名)
                    End Select
                    ' This clears only the local reference; the response itself still belongs to
                    ' 客户端._context.
                    httpListenerResponse = Nothing
                Catch ex As Exception
                    ' The exception message is appended after any earlier error text, joined with
                    ' a separator, so neither message is lost.
                    _text = String.Concat("", If(Len(_text) = 0, "", _text & ""), ex.Message)
                End Try
                ' Whitespace-only text counts as no error.
                If Len(Trim(_text)) <> 0 Then Return False
                Return True
            End Function
        End Class
    End Class
End Namespace
