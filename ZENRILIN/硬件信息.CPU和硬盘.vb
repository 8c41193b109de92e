' 硬件信息: the parts CalteVia's report (CalteVia.信息报告.vb) reads, asked of WMI (Windows only; where
' WMI is absent the query throws and the report leaves the section out).
Imports System.Management

Namespace ZENRILIN
    Partial Public Module 硬件信息

        Public Enum 硬件选择
            CPU处理器
            硬盘驱动器
        End Enum

        ''' <summary>
        ''' The names of the processors or disk drives.
        ''' </summary>
        Public Function 获取硬件信息(选择 As 硬件选择) As List(Of String)
            Dim 类 As String = If(选择 = 硬件选择.CPU处理器, "Win32_Processor", "Win32_DiskDrive")
            Dim 名称 As String = If(选择 = 硬件选择.CPU处理器, "Name", "Model")
            Dim 结果 As New List(Of String)
            Using 查询 As New ManagementObjectSearcher("SELECT " & 名称 & " FROM " & 类)
                For Each 项 As ManagementObject In 查询.Get()
                    结果.Add(CStr(项(名称)))
                Next
            End Using
            Return 结果
        End Function

    End Module
End Namespace
