' Wraps the Windows Firewall COM manager, created from the ProgID "HNetCfg.FwMgr", to add and
' remove application and port exceptions in the current firewall profile, and declares small data
' types used by the system information class. Each firewall method creates its own manager
' instance, so the methods share no state and can be called in any order. Adding an application
' rule first scans the existing authorized applications and returns without change if a rule with
' the same name exists. The other types are a holder for an ID and a language name, several status
' enums and a SYSTEMTIME layout.
Namespace ZENRILIN
Partial Public Class 系统信息
    ''' <summary>
    ''' 用于获取或控制Windows防火墙的函数的类
    ''' </summary>
    Partial Public NotInheritable Class Windows防火墙
        ''' <summary>
        ''' 添加应用程序入站规则
        ''' </summary>
        ''' <param name="规则名称">防火墙规则名称</param>
        ''' <param name="应用程序路径">应用程序完整路径和文件名</param>
        Public Shared Sub 添加应用程序规则(ByVal 规则名称 As String, ByVal 应用程序路径 As String)
            Dim Policy As NetFwTypeLib.INetFwMgr = CType(Activator.CreateInstance(Type.GetTypeFromProgID("HNetCfg.FwMgr")), NetFwTypeLib.INetFwMgr)
            Dim NewRule As NetFwTypeLib.INetFwAuthorizedApplication = CType(Activator.CreateInstance(Type.GetTypeFromProgID("HNetCfg.FwAuthorizedApplication")), NetFwTypeLib.INetFwAuthorizedApplication)
            NewRule.Name = 规则名称
            NewRule.ProcessImageFileName = 应用程序路径
            NewRule.Enabled = True
            Dim IsFound As Boolean = False
            ' The duplicate check compares names only. For example, if "MyApp" already points to
            ' C:\a.exe, adding "MyApp" for C:\b.exe changes nothing.
            For Each Rule As NetFwTypeLib.INetFwAuthorizedApplication In Policy.LocalPolicy.CurrentProfile.AuthorizedApplications
                If NewRule.Name = Rule.Name Then
                    IsFound = True
                    Exit For
                End If
            Next
            ' Returning here means an existing rule is never overwritten or re-enabled by this
            ' method.
            If IsFound = True Then Return
            Policy.LocalPolicy.CurrentProfile.AuthorizedApplications.Add(NewRule)
        End Sub

        ''' <summary>
        ''' 删除端口入站规则
        ''' </summary>
        ''' <param name="端口">要删除的端口</param>
        ''' <param name="协议">端口的协议</param>
        Public Shared Sub 删除端口规则(ByVal 端口 As Integer, ByVal 协议 As 协议类型)
            Dim Policy As NetFwTypeLib.INetFwMgr = CType(Activator.CreateInstance(Type.GetTypeFromProgID("HNetCfg.FwMgr")), NetFwTypeLib.INetFwMgr)
            ' Any value other than TCP or UDP goes to the final branch and removes the
            ' ANY-protocol entry. That includes 任何类型 and out-of-range values such as 5.
            If 协议 = 协议类型.TCP Then
                Policy.LocalPolicy.CurrentProfile.GloballyOpenPorts.Remove(端口, NetFwTypeLib.NET_FW_IP_PROTOCOL_.NET_FW_IP_PROTOCOL_TCP)
            ElseIf 协议 = 协议类型.UDP Then
                Policy.LocalPolicy.CurrentProfile.GloballyOpenPorts.Remove(端口, NetFwTypeLib.NET_FW_IP_PROTOCOL_.NET_FW_IP_PROTOCOL_UDP)
            Else
                Policy.LocalPolicy.CurrentProfile.GloballyOpenPorts.Remove(端口, NetFwTypeLib.NET_FW_IP_PROTOCOL_.NET_FW_IP_PROTOCOL_ANY)
            End If
        End Sub

        ''' <summary>
        ''' 删除应用程序入站规则
        ''' </summary>
        ''' <param name="应用程序路径">用于创建规则的应用程序完整路径和文件名</param>
        Public Shared Sub 删除应用程序规则(ByVal 应用程序路径 As String)
            Dim Policy As NetFwTypeLib.INetFwMgr = CType(Activator.CreateInstance(Type.GetTypeFromProgID("HNetCfg.FwMgr")), NetFwTypeLib.INetFwMgr)
            ' Removal is keyed by the image path, not the rule name. The path must match the one
            ' passed as 应用程序路径 when the rule was added.
            Policy.LocalPolicy.CurrentProfile.AuthorizedApplications.Remove(应用程序路径)
        End Sub

        ''' <summary>
        ''' 指定端口号的协议类型
        ''' </summary>
        Public Enum 协议类型 As Integer
            ''' <summary>
            ''' These values are never passed to the firewall directly. 删除端口规则 maps each one to a
            ''' NET_FW_IP_PROTOCOL_ constant with explicit comparisons.
            ''' </summary>
            TCP = 0
            UDP = 1
            任何类型 = 2
        End Enum
    End Class

    ''' <summary>
    ''' 文本资源类
    ''' </summary>
    Public Class ID和语言
        ''' <summary>
        ''' These fields are Friend, so code in the same assembly can fill an instance built by the
        ''' parameterless constructor. The public properties only read them.
        ''' </summary>
        Friend LanguageId As Integer
        Friend _languageName As String

        ''' <summary>
        ''' 获取该资源的ID
        ''' </summary>
        Public ReadOnly Property ID As Integer
            Get
                Return LanguageId
            End Get
        End Property

        ''' <summary>
        ''' 获取该资源的文本
        ''' </summary>
        Public ReadOnly Property 语言名称 As String
            Get
                Return _languageName
            End Get
        End Property

        ''' <summary>
        ''' 创建一个未设置输入参数的实例
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' 根据资源ID和文本创建一个实例
        ''' <param name="ID">资源的ID</param>
        ''' <param name="语言">该资源的文本</param>
        ''' </summary>
        Public Sub New(ByVal ID As Integer, ByVal 语言 As String)
            Me.LanguageId = ID
            Me._languageName = 语言
        End Sub

        ''' <summary>
        ''' For example, New(2052, "中文") formats as 语言(2052，"中文"), with a full-width comma and
        ''' quoted name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return $"语言({ID}，""{语言名称}"")"
        End Function

    End Class

    ''' <summary>
    ''' 计算机主题色
    ''' </summary>
    Public Enum 主题颜色 As Integer
        ''' <summary>
        ''' 无法确定主题色
        ''' </summary>
        未知 = 0
        ''' <summary>
        ''' 浅色主题色
        ''' </summary>
        浅色 = 1
        ''' <summary>
        ''' 深色主题色
        ''' </summary>
        深色 = 2
    End Enum

    ''' <summary>
    ''' 计算机使用交流电状态
    ''' </summary>
    Public Enum 使用交流电 As Integer
        是 = 0
        否 = 1
        未知 = 2
    End Enum

    ''' <summary>
    ''' 电池电量状态
    ''' </summary>
    Public Enum 电池电量状态 As Integer
        充电中 = 0
        电量充足 = 1
        电量低 = 2
        电量严重不足 = 3
        没有电池 = 4
        未知 = 5
    End Enum

    ''' <summary>
    ''' 运行模式
    ''' </summary>
    Public Enum 运行模式 As Integer
        正常模式 = 0
        安全模式 = 1
        带网络的安全模式 = 2
        未知 = 3
    End Enum

    ''' <summary>
    ''' Eight 16-bit fields in this exact order, with DayOfWeek between Month and Day, match the
    ''' Win32 SYSTEMTIME layout. Reordering them would scramble values marshaled to or from native
    ''' calls.
    ''' </summary>
    Private Structure SYSTEMTIME
        Public Year As Short
        Public Month As Short
        Public DayOfWeek As Short
        Public Day As Short
        Public Hour As Short
        Public Minute As Short
        Public Second As Short
        Public Milliseconds As Short
    End Structure

End Class
End Namespace
