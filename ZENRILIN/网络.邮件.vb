Imports System.Net
Imports System.Net.Mail

Namespace ZENRILIN.网络

    ''' <summary>a mail to send (发送电子邮件, 神扩展/神扩展.字符串替换与分割.vb)</summary>
    Public Class 邮件信息
        Public 主题 As String
        Public 内容 As String
        Public 使用HTML模式 As Boolean
        Public 编码 As Text.Encoding = Text.Encoding.UTF8
    End Class

    ''' <summary>the sign-in to the sender's SMTP server</summary>
    Public Class 邮件服务器验证信息
        Public 用户名 As String
        Public 密码 As String
        Public 使用SSL安全连接 As Boolean
    End Class

    ''' <summary>网络 contents fetched from an address that a setting gives (本机外网IP)</summary>
    Public Module 神网络

        ''' <summary>the address 取内容 reads; Nothing: 取内容 gives ""</summary>
        Public 地址 As String

        Public ReadOnly Property 取内容 As String
            Get
                If String.IsNullOrEmpty(地址) Then Return ""
                Return New Http客户端(10000).下载文本(地址)
            End Get
        End Property

    End Module

End Namespace

Namespace ZENRILIN

    ''' <summary>
    ''' 神邮件: sends a mail through the SMTP server of the sender's domain ("smtp." + the part after
    ''' "@"), port 25, or 587 with SSL.
    ''' </summary>
    Public Module 神邮件

        ''' <summary>1 when the server took the mail</summary>
        Public Function 发送邮箱(发件人邮箱 As String, 发件人邮箱密码 As String, 收件人邮箱 As String, 邮件 As 网络.邮件信息, 验证 As 网络.邮件服务器验证信息) As Integer
            Using 信 As New MailMessage(发件人邮箱, 收件人邮箱) With {.Subject = 邮件.主题, .Body = 邮件.内容, .IsBodyHtml = 邮件.使用HTML模式,
                                                                 .BodyEncoding = 邮件.编码, .SubjectEncoding = 邮件.编码},
                  客户端 As New SmtpClient("smtp." & 发件人邮箱.Substring(发件人邮箱.IndexOf("@"c) + 1))
                If 验证 IsNot Nothing Then
                    客户端.EnableSsl = 验证.使用SSL安全连接
                    If 验证.使用SSL安全连接 Then 客户端.Port = 587
                    客户端.Credentials = New NetworkCredential(验证.用户名, 验证.密码)
                End If
                客户端.Send(信)
                Return 1
            End Using
        End Function

    End Module

    ''' <summary>
    ''' 用作标记文本: marker texts of the 神扩展 string routines; 神道分割符 is a separator whose
    ''' text the code does not show (kept empty, like the hidden strings).
    ''' </summary>
    Public Module 用作标记文本
        Public Const 回车 As String = vbCrLf
        Public Const 神道分割符 As String = ""
        Public Const XAT_AT As String = "@"
        Public ReadOnly UTF8 As Text.Encoding = Text.Encoding.UTF8
    End Module

End Namespace
