' Turns a WebAPI客户端's request text into a list of 查询.参数, binds them by name to a method's
' ParameterInfo with type conversion, and packs objects to and from serialized, optionally
' compressed bytes. BuildQueryParameters builds the list that MatchParameter searches, and
' ResolveParameterValue applies the same conversion rules to a lone value. Every method except
' BuildErrorResponse catches its own exceptions and returns Nothing, so callers must check for
' Nothing.
Imports System.Collections.Concurrent
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Text
Imports System.Web
Imports ZENRILIN
Imports ZENRILIN.神扩展


Namespace ZENRILIN
Partial Public Class CalteVia


    ''' <summary>
    ''' Returns Nothing when skip is set, when there is no session context, when splitting yields
    ''' Nothing, or when anything throws.
    ''' </summary>
    Private Function BuildQueryParameters(ByVal client As WebAPI客户端, ByVal count As Int32, ByVal skip As Boolean) As List(Of 查询.参数)

        Try

            If (skip)

                Return Nothing

            End If

            If IsNothing(client.当前会话上下文) Then
                Return Nothing
            End If

            Dim parts As String() = 分割(读取请求文本(DefaultEncoding, client), "", True)
            If IsNothing(parts) Then

                Return Nothing

            End If

            ' With count above 1, each split piece is parsed on its own, and pieces that 从文本
            ' cannot parse are dropped.
            If (count > 1)

                Dim list = New List(Of 查询.参数)

                parts.遍历(
                    Sub(v)

                        Dim item = 查询.参数.从文本(v)
                        If (item Is Nothing)
                            Return
                        End If
                        list.Add(item)

                    End Sub)

                ' If no piece parsed, the result is Nothing rather than an empty list.
                Return If(list.Count = Nothing, Nothing, list)

            End If

            ' With count of 1 or less, the whole request text becomes a single parameter with an
            ' empty name.
            Return New List(Of 查询.参数) From {New 查询.参数("", 读取请求文本(DefaultEncoding, client))}

        Catch ex As Exception

            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Returns the first parameter whose trimmed name matches info.Name, ignoring case. Its value
    ''' is converted in place, so the caller's list item is changed too.
    ''' </summary>
    Private Function MatchParameter(client As WebAPI客户端, parameters As List(Of 查询.参数), info As ParameterInfo) As 查询.参数

        Try

            For Each item In parameters

                If (item.名称.ToLower().Trim() = info.Name.ToLower().Trim()) Then

                    ' Conversion runs only when the value's runtime type name differs from the
                    ' declared type. A Nothing value makes GetType throw, and the catch then
                    ' returns Nothing.
                    If (item._parameterValue.GetType().FullName <> info.ParameterType.FullName) Then

                        Dim typeName = info.ParameterType.FullName.ToLower()
                        If (typeName = "系统.数据.数据表") Then

                            Dim text = item._parameterValue.ToString().ToLower().Trim()
                            item._parameterValue = Not (text = "" OrElse text = "")

                        ElseIf (typeName = "系统.web.httpcontext") Then

                            If (client Is Nothing) Then

                                Return Nothing

                            End If

                            item._parameterValue = client.当前会话上下文

                        Else

                            ' An impossible conversion, such as "abc" to Int32, throws and makes
                            ' the method return Nothing.
                            item._parameterValue = Convert.ChangeType(item._parameterValue, info.ParameterType)

                        End If

                    End If

                    Return item
                End If

            Next

            Return Nothing

        Catch ex As Exception

            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Uses the same type rules as MatchParameter, but returns the converted value without touching
    ''' any list item.
    ''' </summary>
    Private Function ResolveParameterValue(client As WebAPI客户端, value As Object, info As ParameterInfo) As Object

        Try

            Dim type = info.ParameterType.FullName.ToLower()

            If (type = "系统.数据.数据表") Then

                Dim text = value.ToString().ToLower().Trim()
                Return Not (text = "" OrElse text = "")

            ElseIf (type = "系统.web.httpcontext") Then

                If (client Is Nothing) Then
                    Return Nothing
                End If
                Return client.当前会话上下文

            Else

                Return Convert.ChangeType(value, info.ParameterType)

            End If

        Catch ex As Exception

            Return Nothing

        End Try
    End Function

    ''' <summary>
    ''' A Nothing exception gives an empty string. Otherwise the result is a CustomError with code
    ''' 99 and the exception's message.
    ''' </summary>
    Friend Function BuildErrorResponse(ex As Exception) As Object

        If (ex Is Nothing) Then
            Return ""
        End If

        Return New CustomError(99, ex.Message())
    End Function

#Region "pack"
    ''' <summary>
    ''' Serializes O and compresses the bytes unless 压缩 is False. Any failure returns Nothing.
    ''' </summary>
    Public Shared Function 打包(O As Object, Optional 压缩 As Boolean = True) As 包数据
        Try

            Dim B = (New 反射.序列化).序列化对象(O)
            If (压缩 = False) Then
                Return New 包数据(B)
            End If

            B = 压缩Bytes数组(B)
            Return New 包数据(B)

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Always decompresses before deserializing. On failure it returns Nothing, which for a value
    ''' type t is its default, for example 0 for Int32.
    ''' </summary>
    Public Shared Function 解包(Of t)(Bts As Byte()) As t

        Try
            If (Bts Is Nothing) Then

                Return Nothing

            End If

            Dim B = 解压数据(Bts)
            ' A zero-length decompressed result is treated like a missing one.
            If (B Is Nothing OrElse B.Length = Nothing) Then

                Return Nothing

            End If

            ' If the deserialized object cannot be cast to t, the exception is caught and the
            ' default is returned.
            Return CType((New 反射.序列化).反序列化(B), t)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Same steps as the generic overload, but returns the deserialized object uncast.
    ''' </summary>
    Public Shared Function 解包(Bts As Byte()) As Object

        Try

            If (Bts Is Nothing) Then

                Return Nothing

            End If

            Dim B = 解压数据(Bts)
            If (B Is Nothing OrElse B.Length = Nothing) Then

                Return Nothing

            End If

            Return (New 反射.序列化).反序列化(B)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
#End Region

End Class
End Namespace
