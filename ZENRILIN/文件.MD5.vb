Imports System.Security.Cryptography
Imports System.Text

Namespace ZENRILIN
    Partial Public Class 文件

        ''' <summary>
        ''' MD5 文本的格式
        ''' </summary>
        Public Enum MD5格式
            小写32位
            大写32位
            小写16位
            大写16位
        End Enum

        ''' <summary>
        ''' 文本 (UTF-8) 的 MD5
        ''' </summary>
        Public Shared Function MD5(S As String, Optional 格式 As MD5格式 = MD5格式.小写32位) As String
            ' The text is hashed as its UTF-8 bytes through the byte overload, so both overloads
            ' give the same result for the same bytes.
            Return MD5(Encoding.UTF8.GetBytes(S), 格式)
        End Function

        ''' <summary>
        ''' The 16-byte MD5 digest is formatted as hex by 格式; a value outside the enum gives
        ''' lowercase 32 digits.
        ''' </summary>
        Public Shared Function MD5(Bytes As Byte(), Optional 格式 As MD5格式 = MD5格式.小写32位) As String
            Dim sb As New StringBuilder
            Using h = System.Security.Cryptography.MD5.Create()
                For Each b In h.ComputeHash(Bytes)
                    ' "x2" writes each byte as two lowercase digits, so byte 10 becomes "0a" and
                    ' the digest gives 32 characters.
                    sb.Append(b.ToString("x2"))
                Next
            End Using
            Dim r = sb.ToString()
            ' The 16-digit form is the middle of the 32-digit one.
            If 格式 = MD5格式.小写16位 OrElse 格式 = MD5格式.大写16位 Then r = r.Substring(8, 16)
            ' Upper case is applied after the cut, so 大写16位 gives the middle 16 digits in
            ' capitals.
            If 格式 = MD5格式.大写32位 OrElse 格式 = MD5格式.大写16位 Then r = r.ToUpperInvariant()
            Return r
        End Function

    End Class
End Namespace
