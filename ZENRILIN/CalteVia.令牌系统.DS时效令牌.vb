Imports System.Net

Namespace ZENRILIN
Partial Public Class CalteVia

    Partial Public NotInheritable Class 令牌系统

        ''' <summary>
        ''' 创建一个时效令牌，只能使用次数与时间校验
        ''' </summary>
        Partial Public Class DS时效令牌

            '成员，有效期至、GID、源、可使用次数、已使用次数
            Friend _有效期至 As DateTime
            Friend GroupId As String
            Friend _Source As String
            Friend _可使用次数 As UInteger
            Friend _已使用次数 As UInteger
            ''' <summary>
            ''' Reading this property parses GroupId and then, unless the allowed count is 0
            ''' (unlimited), adds one use to the parsed token before comparing. With 3 allowed and 2
            ''' used, the count becomes 3 and the result is True. With 3 used, it becomes 4 and the
            ''' result is False.
            ''' </summary>
            Friend ReadOnly Property 有效 As Boolean
                Get
                    Dim 令牌 = GroupId.ParseToDSToken()
                    If 令牌 Is Nothing Then Return False
                    If 令牌._可使用次数 = 0 Then Return True
                    令牌._已使用次数 += 1
                    If 令牌._已使用次数 > 令牌._可使用次数 Then Return False
                    Return True
                End Get
            End Property

            ''' <summary>
            ''' 生成令牌密文
            ''' </summary>
            ''' <returns></returns>
            Friend Function 生成令牌密文() As String
                ' Joins the group id, the date digits, the allowed count and the used count, each
                ' followed by a newline. It then appends the lowercase 32-digit MD5 of everything
                ' joined so far.
                Try
                    Dim 密文组件 As New List(Of String)()
                    With 密文组件
                        .Add("")
                        .Add(GroupId & "")
                        .Add(Environment.NewLine)
                        ' The date parts are not zero-padded, so a month of 3 and a day of 5 give
                        ' "35" rather than "0305".
                        .Add($"{_有效期至.Year}{_有效期至.Month}{_有效期至.Day}{_有效期至.Hour}{_有效期至.Minute}{_有效期至.Second}" & "")
                        .Add(Environment.NewLine)
                        .Add($"{_可使用次数}" & "")
                        .Add(Environment.NewLine)
                        .Add($"{_已使用次数}" & "")
                        .Add(Environment.NewLine)
                        .Add(Join(密文组件.ToArray(), "").为MD5签名(文件.MD5格式.小写32位))
                        .Add("")
                    End With
                    Return Join(密文组件.ToArray(), "")
                Catch
                    ' Any failure yields an empty string instead of an exception.
                    Return ""
                End Try
            End Function

            Public Overrides Function ToString() As String
                Return _Source
            End Function

            ''' <summary>
            ''' 获取令牌的详细信息
            ''' </summary>
            ''' <returns></returns>
            Public ReadOnly Property 详细信息 As String
                Get
                    Dim 临时列表 As New List(Of String)
                    With 临时列表
                        .Add($"令牌GID：{GroupId}")
                        .Add($"有效期至：{_有效期至.ToString()}")
                        ' Shows the remaining TimeSpan, or 已过期 once Now reaches the expiry time.
                        .Add($"距离过期：{If(DateTime.Now >= _有效期至, "已过期", (_有效期至 - DateTime.Now).ToString())}")
                        ' An allowed count of 0 is shown as 无限制, and the used count line is then
                        ' left out.
                        .Add($"可使用次数：{If(_可使用次数 = 0, "无限制", _可使用次数)}")
                        If _可使用次数 <> 0 Then .Add($"已使用次数：{_已使用次数}")
                    End With
                    Return Join(临时列表.ToArray(), vbNewLine)
                End Get
            End Property

            ''' <summary>
            ''' 序列化此对象为字节集
            ''' </summary>
            ''' <returns></returns>
            Friend Function ToBytes() As Byte()
                ' Only the _Source text is serialized. The CType operator and 从Bytes创建 reverse
                ' this by deserializing a String and parsing it again.
                Return 令牌密钥交换盒.OM序列化(_Source)
            End Function

            ''' <summary>
            ''' 将字节集反序列化为一个对象
            ''' </summary>
            ''' <param name="Bts">字节集</param>
            Public Shared Widening Operator CType(Bts As Byte()) As DS时效令牌
                Try
                    ' A failed deserialize or parse returns Nothing instead of throwing.
                    Return 令牌密钥交换盒.OM反序列化(Of String)(Bts).ParseToDSToken()
                Catch
                    Return Nothing
                End Try
            End Operator

            ''' <summary>
            ''' 将指定的密文解析为一个令牌对象，解析失败返回Null
            ''' </summary>
            ''' <param name="密文"></param>
            Public Shared Widening Operator CType(密文 As String) As DS时效令牌
                Try
                    Return 密文.ParseToDSToken()
                Catch
                    Return Nothing
                End Try
            End Operator

            ''' <summary>
            ''' 从指定的序列化字节集解析一个 令牌，解析失败返回Null
            ''' </summary>
            ''' <param name="Bts">序列化令牌</param>
            Public Shared Function 从Bytes创建(Bts As Byte()) As DS时效令牌
                Try
                    Dim 令牌 = 令牌密钥交换盒.OM反序列化(Of String)(Bts).ParseToDSToken()
                    ' Debug.Fail only has an effect in debug builds. Nothing is still returned to
                    ' the caller.
                    If 令牌 Is Nothing Then Debug.Fail("")
                    Return 令牌
                Catch
                    Return Nothing
                End Try
            End Function

            ''' <summary>
            ''' 将该时效令牌绑定到指定的请求头中
            ''' </summary>
            Public Sub 绑定到(Headers As WebHeaderCollection)
                Try
                    ' The header name is the literal text 令牌系统 taken from NameOf, so renaming that
                    ' class changes the header name. Any exception is ignored.
                    Headers.Remove(NameOf(令牌系统))
                    Headers.Set(NameOf(令牌系统), _Source)
                Catch
                End Try
            End Sub

        End Class

    End Class

End Class
End Namespace
