Imports System.Web
Imports System.Security.Cryptography
Imports System.Text
Imports ZENRILIN.CalteVia
Imports ZENRILIN.常用工具
Imports System.ComponentModel
Imports System.Web.Script.Serialization
Imports System.Net

Namespace ZENRILIN
Partial Public Class CalteVia

    Partial Public NotInheritable Class 令牌系统
        Partial Public Class DS时效令牌

            ''' <summary>
            ''' Each failure returns Nothing. An exception is logged as a warning before that, but a
            ''' wrong field count or a hash mismatch returns Nothing without logging.
            ''' </summary>
            Public Shared Function 解析时效令牌(ByVal S As String) As DS时效令牌
                Try
                    Dim TIME = 解密数据(S, 加密类型.AES_128_CBC).文本化

                    TIME = TIME.提取字节(TIME.Length - 32)

                    Dim 令牌内容() As String = Split(TIME, "|")

                    ' The token must split into exactly five "|" fields. The first is the group
                    ' id, the second the date, the third and fourth the two counts, and the last
                    ' the reversed hash.
                    If 令牌内容.Length <> 5 Then Return Nothing

                    Dim GID As String = 令牌内容(0)
                    ' The date field must hold six "/" parts in the order year, month, day, hour,
                    ' minute, second. Fewer parts throw IndexOutOfRangeException, which the Catch
                    ' logs before Nothing is returned.
                    Dim DT() As String = Split(令牌内容(1), "/")
                    Dim 可使用次数 As UInteger
                    Dim 已使用次数 As UInteger
                    Dim TK As DS时效令牌


                    TIME = TIME.Substring(0, TIME.Length - 32) & "|" & GID

                    ' The check recomputes MD5X32 over the rebuilt text with "X" appended. It
                    ' compares that with the last field read backwards, so a token whose fields
                    ' were edited fails here.
                    If (TIME & "X").MD5X32 = StrReverse(令牌内容(令牌内容.Length - 1)) Then
                        ' Counts that are negative or not numeric throw when converted to
                        ' UInteger. That exception is caught and logged.
                        Dim 日期 As Date = New DateTime(DT(0), DT(1), DT(2), DT(3), DT(4), DT(5))
                        可使用次数 = 令牌内容(2) '由于不可能有负数的情况
                        已使用次数 = 令牌内容(3)

                        TK = New DS时效令牌(日期, True) With {._可使用次数 = 可使用次数, ._已使用次数 = 已使用次数, .GroupId = GID}
                        TK.刷新密文()
                        Return TK
                    End If
                Catch ex As Exception
                    错误信息.写出(ex, 错误信息.提示类型.Warning)
                End Try
                Return Nothing
            End Function

            ''' <summary>
            ''' Reads only the Authorization header. A missing or empty value returns Nothing, and
            ''' so does any exception, which is not logged here.
            ''' </summary>
            Public Shared Function 从Headers提取(ByVal Headers As WebHeaderCollection) As DS时效令牌
                Try
                    Dim 令牌字符串 As String = Headers(头.Authorization)

                    If 令牌字符串 Is Nothing Then Return Nothing

                    If 令牌字符串.Length = 0 Then Return Nothing

                    Return 解析时效令牌(令牌字符串)
                Catch ex As Exception
                    Return Nothing
                End Try
            End Function
        End Class

        <Serializable>
        Partial Public Class DS密钥令牌
            ''' <summary>
            ''' Token text built once in the constructor and returned as-is by ToString and 绑定到.
            ''' </summary>
            Friend _Source As String = ""
            Friend Key3 As String = ""

            Sub New(ByVal 密钥 As String)
                Key3 = 密钥
                Key3 = Trim(Key3)

                ' A trimmed key shorter than 5 characters gets the 9-character prefix "{!KEY###}",
                ' so "ab" is stored as "{!KEY###}ab". 详细信息 and 过滤 strip exactly those 9 characters
                ' again.
                If Key3.Length < 5 Then
                    Key3 = "{!KEY###}" & Key3
                End If

                _Source = 生成令牌密文()

                ' Registers the key in the shared KeyTokenList at most once. 有效 is true only while
                ' the key stays in that list.
                If Not KeyTokenList.Contains(Key3) Then
                    KeyTokenList.Add(Key3)
                End If
            End Sub

            Friend Function 有效() As Boolean
                Return KeyTokenList.Contains(Key3)
            End Function

            ''' <summary>
            ''' Builds "KEY" + key + MD5X32 of ("KEY" + key) + "TOKEN". For example, key "abcde"
            ''' gives "KEYabcde", then the hash of "KEYabcde", then "TOKEN".
            ''' </summary>
            Friend Function 生成令牌密文() As String
                Try
                    Dim Ts As New List(Of String)

                    Ts.Add("KEY")
                    Ts.Add(Key3)
                    Ts.Add(Join(Ts.ToArray, "").MD5X32)
                    Ts.Add("TOKEN")

                    Return Join(Ts.ToArray, "")

                Catch ex As Exception
                    错误信息.写出(ex)
                End Try
                Return ""
            End Function

            Public Overrides Function ToString() As String
                Return _Source
            End Function

            Public ReadOnly Property 详细信息 As String
                Get
                    Return "密钥令牌[" & If(Key3.Contains("{!"), Key3.Substring(9), Key3)
                End Get
            End Property

            Friend Shared Function 过滤(ByVal Key As String) As String
                If Not Key.Contains("{!") Then Return Key

                Return Key.Substring(9)
            End Function

            ''' <summary>
            ''' Encodes freshly generated text as UTF-8 rather than reusing _Source.
            ''' </summary>
            Friend Function ToBytes() As Byte()
                Return Encoding.UTF8.GetBytes(生成令牌密文())
            End Function

            ''' <summary>
            ''' Any decode or parse exception is swallowed and Nothing is returned.
            ''' </summary>
            Public Shared Widening Operator CType(ByVal Key As Byte()) As DS密钥令牌
                Try
                    Return 解析密钥令牌(Encoding.UTF8.GetString(Key))
                Catch ex As Exception
                    Return Nothing
                End Try
            End Operator


            Public Shared Widening Operator CType(ByVal 密文 As String) As DS密钥令牌
                Try
                    Return 解析密钥令牌(密文)
                Catch ex As Exception
                    Return Nothing
                End Try
            End Operator

            ''' <summary>
            ''' A Nothing parse result is turned into an exception and caught, so every failure path
            ''' ends in Nothing.
            ''' </summary>
            Public Shared Function 从Bytes创建(ByVal Bts As Byte()) As DS密钥令牌
                Try
                    Dim V As DS密钥令牌 = 解析密钥令牌(Encoding.UTF8.GetString(Bts))

                    If V Is Nothing Then
                        Throw New Exception("密钥令牌 对象 为空引用")
                    End If

                    Return V
                Catch ex As Exception
                    Return Nothing
                End Try
            End Function

            Public Sub 绑定到(ByVal Headers As WebHeaderCollection)
                Try
                    ' Removing before adding leaves exactly one Token value in the header.
                    ' Exceptions, such as Headers being Nothing, are ignored.
                    Headers.Remove(头.Token)
                    Headers.Add(头.Token, _Source)
                Catch ex As Exception
                End Try
            End Sub

        End Class
    End Class

End Class
End Namespace
