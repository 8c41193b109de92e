' Holds a result wrapper that converts to and from strings, and a token registry kept in shared
' static lists. 初始化 empties the DS时效令牌 list and starts a background loop. Every 100 ms that loop
' drops entries that have expired or have used up their allowed uses. 提取DS时效令牌 looks entries up by
' GroupId while holding the same lock. A separate string key list is changed through add, remove
' and clear. A fixed set of separator strings can be picked at random or replaced out of text.
Imports System.Web
Imports System.Web.SessionState
Imports System.Security.Cryptography

Namespace ZENRILIN
Partial Public Class CalteVia
    ''' <summary>
    ''' Constructors that omit values default Code to 200 and message to "ok".
    ''' </summary>
    Public Class ResultA
        ''' <summary>
        ''' 返回代码
        ''' </summary>
        Public Property Code As Integer
        ''' <summary>
        ''' 说明文本
        ''' </summary>
        Public Property message As String
        ''' <summary>
        ''' 返回数据
        ''' </summary>
        Public Property Data2 As String
        Public Sub New()
        End Sub
        Public Sub New(code As Integer, message As String, data As String)
            Me.Code = code
            Me.message = message
            Me.Data2 = data
        End Sub
        Public Sub New(code As Integer, data As String)
            Me.Code = code
            Me.message = "ok"
            Me.Data2 = data
        End Sub
        Public Sub New(data As String)
            Me.Code = 200
            Me.message = "ok"
            Me.Data2 = data
        End Sub
        Public Sub New(message As String, data As String)
            Me.Code = 200
            Me.message = message
            Me.Data2 = data
        End Sub

        ''' <summary>
        ''' A plain string becomes a success result with code 200 and message "ok".
        ''' </summary>
        Public Overloads Shared Widening Operator CType(S As String) As ResultA
            Return New ResultA(200, "ok", S)
        End Operator
        ''' <summary>
        ''' Serializes through 神扩展.Json序列化; any exception returns Nothing instead of propagating.
        ''' </summary>
        Public Overloads Shared Widening Operator CType(R As ResultA) As String
            Try
                Return 神扩展.Json序列化(R, True, True)
            Catch ex As Exception
                Return Nothing
            End Try
        End Operator
    End Class

    <Serializable>
    Partial Public NotInheritable Class 令牌系统
        ''' <summary>
        ''' Carries the 令牌类型 for a class, property or method, and allows at most one per target.
        ''' </summary>
        <AttributeUsage(AttributeTargets.Class Or AttributeTargets.Property Or AttributeTargets.Method, AllowMultiple:=False)>
        Public NotInheritable Class 验证令牌
            Inherits Attribute
            Friend _tokenType As 令牌系统.令牌类型 = 令牌系统.令牌类型.DS时效令牌
            Public Sub New(令牌类型 As 令牌系统.令牌类型)
                Me._tokenType = 令牌类型
            End Sub
        End Class
        ''' <summary>
        ''' The cleanup loop and the lookup both lock on TimeTokenList before reading or changing
        ''' it.
        ''' </summary>
        Private Shared ReadOnly TimeTokenList As New List(Of DS时效令牌), KeyTokenList As New List(Of String)
        Private Shared 分割线 As String() = {"gnR5AUimTO", "3K3BGtx4NP", "9mUB85UjnE", "O2GSvWvJWk", "0VpzgRkCsh"}
        <Serializable>
        Partial Public Class DS时效令牌
            ''' <summary>
            ''' Caches ToString() in _Source; call it again after changing fields so the cached text
            ''' stays current.
            ''' </summary>
            Friend Sub 刷新密文()
                _Source = Me.ToString()
            End Sub
        End Class
        Friend Shared Sub 初始化()
            SyncLock TimeTokenList
                TimeTokenList.Clear()
            End SyncLock
            Threading.Thread.Sleep(500)
            Task.Factory.StartNew(AddressOf 时效令牌清理线程)
        End Sub
        Private Shared Sub 时效令牌清理线程()
            Dim Ti As DS时效令牌
            Do
                ' The loop has no exit, and a swallowed exception only skips the current sweep.
                Threading.Thread.Sleep(100)
                Try
                    SyncLock TimeTokenList
                        ' Iterating backward keeps the indexes still to visit valid after a
                        ' removal.
                        For i As Integer = TimeTokenList.Count - 1 To 0 Step -1
                            Ti = TimeTokenList(i)
                            If Now >= Ti._有效期至 Then
                                TimeTokenList.Remove(Ti)
                                Continue For
                            End If
                            ' A limit of zero means unlimited uses; with a limit of 3, the entry
                            ' goes once _已使用次数 reaches 3.
                            If Ti._可使用次数 <> 0 AndAlso Ti._已使用次数 >= Ti._可使用次数 Then
                                TimeTokenList.Remove(Ti)
                            End If
                        Next
                    End SyncLock
                Catch ex As Exception
                End Try
            Loop
        End Sub
        ''' <summary>
        ''' The backward scan returns the last-added match, and ToUpper makes the compare
        ''' case-insensitive; Nothing on no match or an exception.
        ''' </summary>
        Friend Shared Function 提取DS时效令牌(GID As String) As DS时效令牌
            Try
                SyncLock TimeTokenList
                    For i As Integer = TimeTokenList.Count - 1 To 0 Step -1
                        If TimeTokenList(i).GroupId.ToUpper = GID.ToUpper Then
                            Return TimeTokenList(i)
                        End If
                    Next
                End SyncLock
            Catch ex As Exception
            End Try
            Return Nothing
        End Function
        Public Shared Sub 添加DS密钥(密钥 As String)
            密钥 = 密钥.Trim
            ' For example, "ab" is stored as "KEY_PREFIX" & "ab", while keys of 5 or more
            ' characters are kept as trimmed. Removal normalizes the same way, so it matches.
            If 密钥.Length < 5 Then 密钥 = "KEY_PREFIX" & 密钥
            KeyTokenList.Add(密钥)
        End Sub
        Public Shared Sub 删除DS密钥(密钥 As String)
            密钥 = 密钥.Trim
            If 密钥.Length < 5 Then 密钥 = "KEY_PREFIX" & 密钥
            KeyTokenList.Remove(密钥)
        End Sub
        Public Shared Sub 清空DS密钥(密钥 As String)
            ' The 密钥 argument is ignored; every key is removed.
            KeyTokenList.Clear()
        End Sub
        Private Shared Function 随机分割线() As String
            ' The seed is the current millisecond, so calls within the same millisecond pick the
            ' same entry.
            Dim R As New Random(Now.Millisecond)
            Return 分割线(R.Next(0, 分割线.Length))
        End Function
        Private Shared Function 替换分割线(S As String) As String
            Dim Result As String = S, F As String()
            F = 分割线
            For i As Integer = 0 To F.Length - 1
                ' Every occurrence of each separator becomes " ##### ".
                Result = Result.Replace(F(i), " ##### ")
            Next
            Return Result
        End Function
    End Class
End Class
End Namespace
