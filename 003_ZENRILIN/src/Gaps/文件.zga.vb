Namespace ZENRILIN
    Partial Public Class 文件

        ''' <summary>
        ''' the whole text of the file in 编码; Nothing when it cannot be read (读取文本文件)
        ''' </summary>
        Public Shared Function ReadToEnd(文件路径 As String, 编码 As System.Text.Encoding) As String
            Try
                Return IO.File.ReadAllText(文件路径, 编码)
            Catch
                Return Nothing
            End Try
        End Function

    End Class
End Namespace
