' Reads and writes OEM branding values (maker, model, website, logo path, support phone and hours)
' as named values under HKLM\SYSTEM\CurrentControlSet\services\OEMINFO. Each property reads
' through the private GetValue helper, which opens the key afresh for each call and closes it
' again; SetValue does the same for writes. Logo图标文件 uses the stored "Logo" path, so that path has
' to be set through Logo图标路径 before the bitmap setter writes anything. The nested Windows防火墙 class
' adds a named open-port rule to the current firewall profile through the firewall COM objects,
' and skips the add when a rule of that name already exists.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Management
Imports System.Drawing

Namespace ZENRILIN
Partial Public Class 系统信息
    ''' <summary>
    ''' 原厂信息
    ''' </summary>
    Public Class OEM信息
        ''' <summary>
        ''' Shared handle, first opened read-only. SetValue and GetValue reopen the key on every
        ''' call and close it afterwards, so this field only ever holds the handle from the most
        ''' recent call.
        ''' </summary>
        Private Shared OEM信息注册表 As RegistryKey = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\services\OEMINFO", False)


        ''' <summary>
        ''' 设置注册表信息
        ''' </summary>
        ''' <param name="KeyName">键名</param>
        ''' <param name="Value">数据</param>
        Private Shared Sub SetValue(KeyName, Value)
            ' The earlier handle, which may still be the read-only one from the field initializer,
            ' is closed before a writable handle replaces it.
            If OEM信息注册表 IsNot Nothing Then OEM信息注册表.Close()
            OEM信息注册表 = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\services\OEMINFO", True)
            ' If the OEMINFO key does not exist, the open yields Nothing and the write is silently
            ' dropped; nothing here creates the key.
            If OEM信息注册表 Is Nothing = False Then
                Try
                    OEM信息注册表.SetValue(KeyName, Value)
                Finally
                    ' Finally closes the handle even when SetValue throws, so a failed write does
                    ' not leave the writable key open.
                    OEM信息注册表.Close()
                End Try
            End If
        End Sub
        ''' <summary>
        ''' 读取注册表信息
        ''' </summary>
        ''' <param name="KeyName">键名</param>
        Private Shared Function GetValue(KeyName) As String
            If OEM信息注册表 IsNot Nothing Then OEM信息注册表.Close()
            OEM信息注册表 = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\services\OEMINFO", False)
            If OEM信息注册表 Is Nothing = False Then
                ' A missing value name yields the default "", so callers can't tell an unset value
                ' from one stored as empty.
                Dim Value As String = OEM信息注册表.GetValue(KeyName, "")
                OEM信息注册表.Close()
                Return Value
            Else
                ' A missing key also reads as "", the same as the missing-value case.
                Return ""
            End If
        End Function

        ''' <summary>
        ''' 获取或设置厂商信息
        ''' </summary>
        ''' <value>品牌信息</value>
        ''' <returns>品牌信息</returns>
        Public Shared Property 制造商 As String
            Get
                Return GetValue("制造商")
            End Get
            Set(ByVal value As String)
                SetValue("制造商", value)
            End Set
        End Property
        ''' <summary>
        ''' 获取或设置产品型号
        ''' </summary>
        ''' <value>产品型号</value>
        ''' <returns>产品型号</returns>
        Public Shared Property 型号 As String
            Get
                Return GetValue("型号")
            End Get
            Set(ByVal value As String)
                SetValue("型号", value)
            End Set
        End Property
        ''' <summary>
        ''' 获取或设置网站
        ''' </summary>
        ''' <value>网页地址</value>
        ''' <returns>网页地址</returns>
        Public Shared Property 网站 As String
            Get
                Return GetValue("网站")
            End Get
            Set(ByVal value As String)
                SetValue("网站", value)
            End Set
        End Property
        ''' <summary>
        ''' 获取或设置Logo
        ''' </summary>
        ''' <value>Logo图片</value>
        ''' <returns>Logo图片</returns>
        Public Shared Property Logo图标文件 As Bitmap
            Get
                Dim Logo图标路径 As String = GetValue("Logo")
                ' In VB a string compared with Nothing is compared as "", so this branch is
                ' skipped both when the path is unset and when it is empty.
                If Logo图标路径 = Nothing = False Then
                    If IO.File.Exists(Logo图标路径) Then
                        ' The bitmap is loaded from the file at the stored path; when a path is
                        ' stored but no file exists there, the getter returns Nothing instead.
                        Return New Bitmap(Logo图标路径)
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As Bitmap)
                ' The setter only overwrites the image file at the path already stored under
                ' "Logo" and never writes the registry, so with no path stored the assignment has
                ' no effect.
                Dim Logo图标路径 As String = GetValue("Logo")
                If Logo图标路径 = Nothing = False Then
                    value.Save(Logo图标路径)
                End If
            End Set
        End Property
        ''' <summary>
        ''' Logo图标路径
        ''' </summary>
        ''' <value>图片路径</value>
        ''' <returns>图标路径</returns>
        Public Shared Property Logo图标路径 As String
            Get
                Return GetValue("Logo")
            End Get
            Set(ByVal value As String)
                SetValue("Logo", value)
            End Set
        End Property
        ''' <summary>
        ''' 获取或设置服务热线
        ''' </summary>
        ''' <value>服务热线</value>
        ''' <returns>服务热线</returns>
        Public Shared Property 电话号码 As String
            Get
                Return GetValue("电话号码")
            End Get
            Set(ByVal value As String)
                SetValue("电话号码", value)
            End Set
        End Property
        ''' <summary>
        ''' 获取或设置服务小时数
        ''' </summary>
        ''' <value>小时数</value>
        ''' <returns>小时数</returns>
        Public Shared Property 支持小时数 As String
            Get
                Return GetValue("支持小时数")
            End Get
            Set(ByVal value As String)
                SetValue("支持小时数", value)
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Windows 防火墙
    ''' </summary>
    Partial Public NotInheritable Class Windows防火墙
        ''' <summary>
        ''' The private constructor keeps the class from being instantiated, so its members are used
        ''' through the class itself.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' 添加端口规则
        ''' </summary>
        ''' <param name="规则名称">所需添加的规则名称</param>
        ''' <param name="端口">所需添加的端口</param>
        ''' <param name="协议">添加后应用的规则协议</param>
        Public Shared Sub 添加端口规则(规则名称 As String, 端口 As Integer, 协议 As Windows防火墙.协议类型)
            ' Both objects are created late-bound from their COM ProgIDs: the manager gives access
            ' to the current profile's open ports, and the second object is the new port entry
            ' being filled in.
            Dim CurrentProfile As NetFwTypeLib.INetFwMgr = DirectCast(Activator.CreateInstance(Type.GetTypeFromProgID("HNetCfg.FwMgr")), NetFwTypeLib.INetFwMgr)
            Dim Result As NetFwTypeLib.INetFwOpenPort = DirectCast(Activator.CreateInstance(Type.GetTypeFromProgID("HNetCfg.FWOpenPort")), NetFwTypeLib.INetFwOpenPort)
            Result.Name = 规则名称
            Result.Port = 端口
            ' TCP and UDP map to their own protocol; any other value opens the port for every protocol.
            If 协议 = Windows防火墙.协议类型.TCP Then
                Result.Protocol = NetFwTypeLib.NET_FW_IP_PROTOCOL_.NET_FW_IP_PROTOCOL_TCP
            ElseIf 协议 = Windows防火墙.协议类型.UDP Then
                Result.Protocol = NetFwTypeLib.NET_FW_IP_PROTOCOL_.NET_FW_IP_PROTOCOL_UDP
            Else
                '无协议，即应用到所有协议
                Result.Protocol = NetFwTypeLib.NET_FW_IP_PROTOCOL_.NET_FW_IP_PROTOCOL_ANY
            End If
            ' The rule applies to every remote address and is enabled as soon as it is added.
            Result.Scope = NetFwTypeLib.NET_FW_SCOPE_.NET_FW_SCOPE_ALL
            Result.Enabled = True
            Dim CurrentPorts As NetFwTypeLib.INetFwOpenPort = Nothing
            Dim IsContained As Boolean = False
            ' Existing entries are matched by name alone, so an existing rule with the same name
            ' but a different port or protocol causes the new one to be skipped.
            For Each CurrentPorts In CurrentProfile.LocalPolicy.CurrentProfile.GloballyOpenPorts
                If Result.Name = CurrentPorts.Name Then
                    IsContained = True
                    Exit For
                End If
            Next
            If IsContained = False Then
                CurrentProfile.LocalPolicy.CurrentProfile.GloballyOpenPorts.Add(Result)
            End If
        End Sub

    End Class
End Class
End Namespace
