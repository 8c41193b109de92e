Imports System.Security.Cryptography
Imports System.Text

Namespace ZENRILIN
    ''' <summary>
    ''' DS密法: the project's own text cipher (加密/解密 with a key, output that survives transfer).
    ''' Its algorithm is not in the source; chosen here: AES-256-CBC (PKCS7) with the SHA-256 of the
    ''' key text's UTF-8 bytes as key and a random IV in front of the cipher bytes, all as Base64.
    ''' Text written by another build's DS密法 does not read back.
    ''' </summary>
    Public NotInheritable Class DS密法

        Public Function 加密(S As String, Key As String) As String
            Using A = 新AES(Key)
                A.GenerateIV()
                Dim 明文 = Encoding.UTF8.GetBytes(S)
                Dim 密文 = A.CreateEncryptor().TransformFinalBlock(明文, 0, 明文.Length)
                Return Convert.ToBase64String(A.IV.Concat(密文).ToArray())
            End Using
        End Function

        ''' <summary>a wrong key or text that is not from 加密 throws (CryptographicException, FormatException)</summary>
        Public Function 解密(S As String, Key As String) As String
            Dim 全部 = Convert.FromBase64String(S)
            Using A = 新AES(Key)
                A.IV = 全部.Take(16).ToArray()
                Return Encoding.UTF8.GetString(A.CreateDecryptor().TransformFinalBlock(全部, 16, 全部.Length - 16))
            End Using
        End Function

        Private Shared Function 新AES(Key As String) As Aes
            Dim A = Aes.Create()
            Using H = SHA256.Create()
                A.Key = H.ComputeHash(Encoding.UTF8.GetBytes(Key))
            End Using
            Return A
        End Function

    End Class
End Namespace
