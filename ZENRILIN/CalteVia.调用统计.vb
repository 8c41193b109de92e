' Reports and resets per-method call statistics for every web API in _webApis, and builds escaped
' byte arrays and setting keys from strings. Each public member walks the nested _webApis and
' _methods lists. 调用统计数据 copies each method's LastCallTicks and ParameterNames into 调用统计信息
' records, and the two 清理 subs reset those same fields in place. Exceptions are logged through
' WriteException and raised through 遇到错误 rather than thrown. The property and both private
' functions return empty results unless 核心计数器 is in 状态.已启动.
Option Strict Off
Imports System.Web.Script.Serialization
Imports System.ComponentModel

Namespace ZENRILIN
Partial Public Class CalteVia

    ''' <summary>
    ''' 返回所有API的调用统计
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property 调用统计数据 As List(Of 调用统计信息)
        Get
            ' If the counter is not started, Exit Property makes the getter return Nothing rather
            ' than an empty list, so callers must check for Nothing.
            If Me.核心计数器.当前状态 <> 状态.已启动 Then Exit Property
            Dim fls As New List(Of 调用统计信息)
            Try
                For Each ele In Me._webApis
                    For Each sub_ele In ele._methods
                        Dim 统计 As New 调用统计信息
                        With 统计
                            ._方法名 = sub_ele.Method.Name
                            ._类名 = ele.ToString()
                            ._调用次数 = sub_ele.LastCallTicks
                            ._客户端IP地址列表 = sub_ele.ParameterNames
                            ' A null ParameterNames is replaced with a new empty list, so a
                            ' returned record never carries Nothing here.
                            If ._客户端IP地址列表 Is Nothing Then
                                ._客户端IP地址列表 = New List(Of String)
                            End If
                        End With
                        fls.Add(统计)
                    Next
                Next
            Catch ex As Exception
                ' If one method throws partway through, the records already added are still
                ' returned.
                WriteException(ex)
                RaiseEvent 遇到错误(ex)
            End Try

            Return fls
        End Get
    End Property
    ''' <summary>
    ''' 清理之前的IP列表缓存
    ''' </summary>
    Public Sub 清理调用IP缓存列表()
        Try
            For Each ele In Me._webApis
                For Each sub_ele In ele._methods
                    ' Methods whose ParameterNames was never created are skipped, and the others
                    ' are emptied in place.
                    If sub_ele.ParameterNames Is Nothing Then Continue For
                    sub_ele.ParameterNames.Clear()
                Next
            Next
        Catch ex As Exception
            WriteException(ex)
            RaiseEvent 遇到错误(ex)
        End Try
    End Sub
    ''' <summary>
    ''' 清空调用次数统计
    ''' </summary>
    Public Sub 清理调用次数()
        Try
            For Each ele In Me._webApis
                For Each sub_ele In ele._methods
                    ' Only LastCallTicks is reset. ParameterNames is left alone and needs
                    ' 清理调用IP缓存列表.
                    sub_ele.LastCallTicks = 0
                Next
            Next
        Catch ex As Exception
            WriteException(ex)
            RaiseEvent 遇到错误(ex)
        End Try
    End Sub

    Private Function ParseBase64Bytes(ByVal APIString As String) As Byte()
        Dim bytApiParam() As Byte
        Try
            If Me.核心计数器.当前状态 <> 状态.已启动 Then
                Return Nothing
            End If
            Dim decdStr As String = APIString
            ' Escaping runs only when the marker is absent under case-insensitive comparison.
            ' Every "&" becomes "%26", and the marker is then replaced until Contains no longer
            ' finds it.
            If InStr(APIString, IntConstOps.DecodeString(1600, IntConstOps.Table), CompareMethod.Text) = 0 Then
                decdStr = Replace(APIString,
                                  Web.HttpUtility.UrlDecode("%26"),
                                  Web.HttpUtility.UrlDecode("%25%32%36"),
                                  , , CompareMethod.Text)
                While decdStr.Contains(IntConstOps.DecodeString(1600, IntConstOps.Table))
                    decdStr = Replace(decdStr,
                                      IntConstOps.DecodeString(1600, IntConstOps.Table),
                                      Web.HttpUtility.UrlDecode("%25%32%36"),
                                      , , CompareMethod.Text)
                End While
            End If
            ' Empty text gives Nothing instead of a zero-length array. Other text is encoded with
            ' DefaultEncoding.
            If Len(decdStr) > 0 Then
                bytApiParam = DefaultEncoding.GetBytes(decdStr)
            Else
                bytApiParam = Nothing
            End If
        Catch ex As Exception
            WriteException(ex)
            RaiseEvent 遇到错误(ex)
            Return Nothing
        End Try
        Return bytApiParam
    End Function

    Private Function ReadLongSetting(ByVal APIClassName As String) As Long
        Dim intCount As Long
        Try
            If Me.核心计数器.当前状态 <> 状态.已启动 Then
                Return 0
            End If
            ' The key is a decoded prefix, then 核心计数器.ToString(), then APIClassName, with "&"
            ' escaped as in ParseBase64Bytes. For example, APIClassName "A&B" ends the key with
            ' "A%26B".
            Dim statics As String = Replace(IntConstOps.DecodeString(1652, IntConstOps.Table) & Me.核心计数器.ToString() & APIClassName,
                                            Web.HttpUtility.UrlDecode("%26"),
                                            Web.HttpUtility.UrlDecode("%25%32%36"),
                                            , , CompareMethod.Text)
            While statics.Contains(IntConstOps.DecodeString(1600, IntConstOps.Table))
                statics = Replace(statics,
                                  IntConstOps.DecodeString(1600, IntConstOps.Table),
                                  Web.HttpUtility.UrlDecode("%25%32%36"),
                                  , , CompareMethod.Text)
            End While
            If Len(statics) = 0 Then
                intCount = 0
                Return intCount
            End If
            ' Whatever ReadSettingValue returns becomes the count. Any exception resets it to 0.
            intCount = ReadSettingValue(statics)
        Catch ex As Exception
            WriteException(ex)
            RaiseEvent 遇到错误(ex)
            intCount = 0
        End Try
        Return intCount
    End Function
End Class
End Namespace
