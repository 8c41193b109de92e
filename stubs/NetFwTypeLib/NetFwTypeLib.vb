' Stand-in for the Windows Firewall type library NetFwTypeLib (its interop assembly is not to be had here;
' there is no COM). Only the interfaces and values that ZENRILIN's 系统信息.Windows防火墙 (系统信息.OEM信息.vb,
' 系统信息.Windows防火墙.vb) uses, shaped from those callers. The firewall manager itself is reached through
' Type.GetTypeFromProgID("HNetCfg.FwMgr"), which gives nothing off Windows.
Namespace NetFwTypeLib

    Public Enum NET_FW_IP_PROTOCOL_
        NET_FW_IP_PROTOCOL_TCP = 6
        NET_FW_IP_PROTOCOL_UDP = 17
        NET_FW_IP_PROTOCOL_ANY = 256
    End Enum

    Public Enum NET_FW_SCOPE_
        NET_FW_SCOPE_ALL = 0
    End Enum

    Public Interface INetFwMgr
        ReadOnly Property LocalPolicy As INetFwPolicy
    End Interface

    Public Interface INetFwPolicy
        ReadOnly Property CurrentProfile As INetFwProfile
    End Interface

    Public Interface INetFwProfile
        ReadOnly Property AuthorizedApplications As INetFwAuthorizedApplications
        ReadOnly Property GloballyOpenPorts As INetFwOpenPorts
    End Interface

    Public Interface INetFwAuthorizedApplications
        Inherits IEnumerable
        Sub Add(app As INetFwAuthorizedApplication)
        Sub Remove(imageFileName As String)
    End Interface

    Public Interface INetFwOpenPorts
        Inherits IEnumerable
        Sub Add(port As INetFwOpenPort)
        Sub Remove(portNumber As Integer, ipProtocol As NET_FW_IP_PROTOCOL_)
    End Interface

    Public Interface INetFwAuthorizedApplication
        Property Name As String
        Property ProcessImageFileName As String
        Property Enabled As Boolean
    End Interface

    Public Interface INetFwOpenPort
        Property Name As String
        Property Port As Integer
        Property Protocol As NET_FW_IP_PROTOCOL_
        Property Scope As NET_FW_SCOPE_
        Property Enabled As Boolean
    End Interface

End Namespace
