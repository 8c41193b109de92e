Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Net.Mime
Imports System.Net
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports ZENRILIN.WebApiClientJS
Imports ZENRILIN.Json兼容

Namespace ZENRILIN
    Partial Public Class CalteVia
        ''' <summary>
        ''' Pairs a numeric error ID with a message; ToString joins them with one space, so ID 404
        ''' and Msg "missing" give "404 missing".
        ''' </summary>
        Public Structure CustomError
            Dim ID As Integer
            Dim Msg As String
            Sub New(ID As Integer, Msg As String)
                Me.ID = ID
                Me.Msg = Msg
            End Sub
            Public Overrides Function ToString() As String
                Return $"{ID} {Msg}"
            End Function
        End Structure 'CustomError

        Partial Public NotInheritable Class 令牌系统
            Partial Public Class DS密钥令牌
                ''' <summary>
                ''' Returns Nothing on any failure, including exceptions, so callers only need a
                ''' null check.
                ''' </summary>
                Public Shared Function 解析密钥令牌(S As String) As DS密钥令牌
                    Try
                        Dim SS = HttpUtility.UrlDecode(S)
                        ' A decoded string that lacks the new-format prefix but contains the other
                        ' separator is rejected.
                        If Not SS.StartsWith(新令牌分割符) Then
                            If SS.Contains(令牌分割符) Then
                                Return Nothing
                            End If
                        End If
                        ' Keeps only the text between the start and end markers; its last 32
                        ' characters are the checksum.
                        SS = HttpWebHelper.取中间文本(SS, 令牌起始符, 令牌结束符, "", False)
                        ' A string shorter than 32 characters makes Substring throw, which the
                        ' Catch turns into Nothing.
                        Dim Key = SS.Substring(SS.Length - 32)
                        ' The checksum must equal the lowercase 32-digit MD5 of the new-format
                        ' separator plus the payload. For a 40-character string, the first 8
                        ' characters are hashed and compared with the last 32.
                        If 文件.MD5(新令牌分割符 & SS.Substring(0, SS.Length - 32), 文件.MD5格式.小写32位) <> Key Then
                            '//本地验证失败
                            Return Nothing
                        End If
                        SS = SS.Substring(0, SS.Length - 32)
                        ' The token is the payload text left of the post-decode breakpoint.
                        Dim Token = HttpWebHelper.取左边文本(SS, 解码后断点)
                        Return New DS密钥令牌(Token, True)
                    Catch ex As Exception
                        Return Nothing
                    End Try
                End Function
                ''' <summary>
                ''' Reads the token header; in Visual Basic a missing header compares equal to "",
                ''' so absent and empty headers both yield Nothing.
                ''' </summary>
                Public Shared Function 从Headers提取(Headers As WebHeaderCollection) As DS密钥令牌
                    Try
                        Dim SB = Headers(新请求头标准_令牌KEY)
                        If SB = "" Then
                            '//没有令牌的无效请求，返回一个Nothing
                            Return Nothing
                        Else
                            '//此处为真实令牌数组
                            Return 解析密钥令牌(SB)
                        End If
                    Catch ex As Exception
                        Return Nothing
                    End Try
                End Function
            End Class 'DS密钥令牌
            ''' <summary>
            ''' The integer values 0 and 1 are fixed explicitly.
            ''' </summary>
            Public Enum 令牌类型 As Integer
                DS时效令牌 = 0
                DS密钥令牌 = 1
            End Enum '令牌类型
        End Class '令牌系统

        Friend Enum 浏览器类型 As Integer
            IE = 0
            Chorme = 1
            Safari = 2
            FireFox = 3
            Edge = 4
            Opera = 5
        End Enum

        ''' <summary>
        ''' 描述特性表示此成员调用时需要访问的权限
        ''' </summary>
        ''' <remarks>可以是属性和方法</remarks>
        <System.AttributeUsage(AttributeTargets.Method Or AttributeTargets.Property, AllowMultiple:=False)> Public Class 访问权限
            '//访问权限Attribute
            Inherits Attribute
            ''' <summary>
            ''' Holds the level passed to the constructor; AllowMultiple is False, so a member
            ''' carries at most one such value.
            ''' </summary>
            Friend _accessLevel As Integer = 0
            Sub New(访问权限 As Integer)
                _accessLevel = 访问权限
            End Sub
        End Class
        ''' <summary>
        ''' 验证特定访问权限，此时只有此Attribute存在或者值符合才能提交访问
        ''' </summary>
        ''' <remarks></remarks>
        <System.AttributeUsage(AttributeTargets.Method Or AttributeTargets.Property, AllowMultiple:=False)> Public Class 特定访问权限
            Inherits Attribute
            ''' <summary>
            ''' Stores the specific level given at construction, readable within the assembly.
            ''' </summary>
            Friend _specificAccessLevel As Integer = 0
            Sub New(访问权限 As Integer)
                _specificAccessLevel = 访问权限
            End Sub
        End Class
    End Class
End Namespace
