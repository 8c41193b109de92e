' Creates, checks and lists directories through thin wrappers that report success as a Boolean
' instead of throwing.
Imports System.IO
Namespace TY
Public Module TYWJJ文件夹


    '返回创建成功还是失败
    Public Function 创建文件夹(ByVal 路径 As String) As Boolean
        Try
            ' This also creates any missing parent folders, and it still returns True when the
            ' folder already exists.
            My.Computer.FileSystem.CreateDirectory(路径)
            Return True
        Catch ex As Exception

            Return False
        End Try

    End Function

    Public Function 判断文件夹是否存在(ByVal 路径 As String) As Boolean
        Return My.Computer.FileSystem.DirectoryExists(路径)
    End Function


    '            C:\   把这个C:\目录下的所有目录 即包含子目录的目录加入返回数组
    Public Function 遍历文件夹名(ByVal 目录 As String, ByRef 返回数组() As String) As Boolean
        Try
            Dim 目录信息 As New DirectoryInfo(目录)
            ' GetDirectories returns only the immediate child folders, and only their names are
            ' kept. An empty folder yields a zero-length array. On failure, 返回数组 is left
            ' unchanged.
            Dim 子目录集合 As DirectoryInfo() = 目录信息.GetDirectories()
            Dim 文件夹名(子目录集合.Length - 1) As String
            Dim 序号 As Integer
            For 序号 = 0 To 子目录集合.Length - 1

                文件夹名(序号) = 子目录集合(序号).Name
            Next
            返回数组 = 文件夹名
            Return True
        Catch ex As Exception

            Return False
        End Try
    End Function


End Module
End Namespace
