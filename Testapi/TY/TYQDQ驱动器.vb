' Reads drive properties and renames a drive's volume label, with each function building a fresh
' DriveInfo from its argument and reading or setting one property. No state is shared, so the
' functions can be called in any order. Failures never propagate. Text results come back as "",
' sizes as -1 and flags as False, so callers must check for these values.
Imports System.IO

Namespace TY
Public Module TYQDQ驱动器

    'data  分区操作
    '传入参数:路径    返回:路径所在的驱动器分区 卷标名字    比如:C:\  返回: C:\
    Public Function 获取分区名称(ByVal 路径 As String) As String
        Try
            ' If the DriveInfo constructor rejects the argument, or a property read fails, the
            ' exception is caught and "" is returned.
            Dim d1 As New DriveInfo(路径)
            Return d1.Name
        Catch ex As Exception

            Return ""
        End Try

    End Function

    '比如:C:\Windows  返回:NTFS
    Public Function 获取文件系统名称(ByVal 路径 As String) As String
        Try
            Dim d1 As New DriveInfo(路径)
            Return d1.DriveFormat
        Catch ex As Exception

            Return ""
        End Try

    End Function


    'Fixed固定 校验固定   CDRom光盘ejin 合法
    '       Removable移动
    '传入参数:路径 比如:C:\windows    返回:类型 可填写 Fixed Removable CDRom 
    Public Function 获取分区类型(ByVal 路径 As String) As String
        Try
            Dim d2 As New DriveInfo(路径)
            Return d2.DriveType.ToString
        Catch ex As Exception

            Return ""
        End Try

    End Function

    '存在True 不存在False
    Public Function 获取分区是否存在(ByVal 路径 As String) As Boolean
        Try
            Dim d3 As New DriveInfo(路径)
            ' This returns IsReady, not whether the drive exists. A present drive that is not
            ' ready, such as an empty optical drive, also gives False.
            Return d3.IsReady
        Catch ex As Exception

            Return False
        End Try

    End Function

    '传入参数: 路径 
    '返回结果:      传入路径的分区根目录  比如路径是C:\Windows 返回C:\
    Public Function 获取分区根目录(ByVal 路径 As String) As String
        Try
            Dim d4 As New DriveInfo(路径)
            Return d4.RootDirectory.ToString
        Catch ex As Exception

            Return ""
        End Try

    End Function

    '任意路径均可 
    '返回 可用空间 单位G
    Public Function 获取分区可用空间大小G(ByVal 分区名 As String) As Single
        Try
            Dim 盘符 As New DriveInfo(分区名)
            ' Bytes are divided by 1073741824 and rounded to two decimals. For example, 1610612736
            ' bytes gives 1.5. TotalFreeSpace ignores per-user quotas, and -1 marks a failure so
            ' it is not confused with a full drive at 0.
            Return System.Math.Round(盘符.TotalFreeSpace / (1024 * 1024 * 1024), 2)
        Catch ex As Exception

            Return -1
        End Try

    End Function
 
    '任意路径均可 
    '返回 总空间 单位G 
    Public Function 获取分区总空间大小G(ByVal 分区名 As String) As Single
        Try
            Dim 盘符 As New DriveInfo(分区名)
            ' The same conversion applies to total capacity. For example, 53687091200 bytes gives
            ' 50.
            Return System.Math.Round(盘符.TotalSize / (1024 * 1024 * 1024), 2)
        Catch ex As Exception

            Return -1
        End Try

    End Function

    '任意路径均可  比如:C:\ 
    '返回                      D盘 
    Public Function 获取分区卷标(ByVal 分区名 As String) As String
        Try
            Dim 盘符 As New DriveInfo(分区名)
            Return 盘符.VolumeLabel
        Catch ex As Exception

            Return ""
        End Try

    End Function

    '任意路径均可 
    '            D盘
    Public Function 设置分区卷标(ByVal 分区名 As String, ByVal 新卷标名 As String) As Boolean
        Try
            Dim 盘符 As New DriveInfo(分区名)
            盘符.VolumeLabel = 新卷标名
            Return True
        Catch ex As Exception

            Return False
        End Try
    End Function


End Module
End Namespace
