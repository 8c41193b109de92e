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

        ''' <summary>the folder picker of 打开文件夹对话框: 文件夹 is the chosen folder</summary>
        Public Class 文件夹选择对话框
            Public 文件夹 As String

            Public Function ShowDialog(Optional 宿主 As IWin32Window = Nothing) As DialogResult
                Using 对话框 As New FolderBrowserDialog With {.SelectedPath = 文件夹}
                    Dim r = 对话框.ShowDialog(宿主)
                    If r = DialogResult.OK Then 文件夹 = 对话框.SelectedPath
                    Return r
                End Using
            End Function
        End Class

    End Class
End Namespace
