' Members the licence check (DS单机授权.vb, DS单机授权验证.vb, MainForm.2.vb) calls but no file declares.
Imports System.Security.Cryptography

Namespace ZENRILIN
    Partial Public Class DS单机授权
        ''' <summary>This machine's code: 16 hex digits of the MD5 of its name and user name.</summary>
        Private Function 生成机器码() As String
            Using md5 As MD5 = MD5.Create()
                Dim 摘要 As Byte() = md5.ComputeHash(Text.Encoding.UTF8.GetBytes(Environment.MachineName & "|" & Environment.UserName))
                Return BitConverter.ToString(摘要, 0, 8).Replace("-", "")
            End Using
        End Function
    End Class

    Friend Module 授权公用
        ''' <summary>The default software name of a licence: the host program's product name.</summary>
        Friend ReadOnly Property DS软件基本名称 As String
            Get
                Return Application.ProductName
            End Get
        End Property

        ''' <summary>Writes a message of the licence dialog to the trace listeners.</summary>
        Friend Sub 写日志(消息 As String, 标题 As String, 来源 As String, 附加 As Object)
            Trace.WriteLine(消息, 标题)
        End Sub
    End Module
End Namespace
