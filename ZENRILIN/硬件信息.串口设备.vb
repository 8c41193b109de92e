Imports System.IO.Ports
Imports System.Management

Namespace ZENRILIN
    Partial Public Module 硬件信息

        ''' <summary>一个串口：端口名 (如 COM3) 和设备名称 (Windows 设备管理器中的名称，取不到时为空)</summary>
        Public Class 串口设备
            Public 串口名称 As String
            Public 设备名称 As String
        End Class

        ''' <summary>本机的串口，按端口名排序 (串口选择窗口 串口选择.vb 列出它们)</summary>
        Public ReadOnly Property 串口设备列表 As List(Of 串口设备)
            Get
                Dim 名称表 As New Dictionary(Of String, String)
                Try
                    ' Windows: the Plug and Play names carry the port in brackets, e.g. "USB Serial Port (COM3)".
                    Using 查询 As New ManagementObjectSearcher("SELECT Name FROM Win32_PnPEntity WHERE Name LIKE '%(COM%'")
                        For Each 项 As ManagementObject In 查询.Get()
                            Dim 名称 = CStr(项("Name"))
                            Dim 起 = 名称.LastIndexOf("(COM")
                            名称表(名称.Substring(起 + 1).TrimEnd(")"c)) = 名称.Substring(0, 起).Trim()
                        Next
                    End Using
                Catch ex As Exception
                End Try
                Return SerialPort.GetPortNames().OrderBy(Function(x) x).Select(Function(x) New 串口设备 With {.串口名称 = x, .设备名称 = If(名称表.ContainsKey(x), 名称表(x), "")}).ToList()
            End Get
        End Property

    End Module
End Namespace
