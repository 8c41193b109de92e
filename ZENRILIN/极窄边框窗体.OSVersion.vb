Namespace ZENRILIN
Partial Public Class 极窄边框窗体

    ''' <summary>The running system's version, read by the Windows 10 border checks (极窄边框窗体.vb).</summary>
    Private NotInheritable Class OSVersion
        ''' <summary>主版本号、次版本号、内部版本号、修订号</summary>
        Friend Shared Function GetVersionDecimals() As Decimal()
            Dim v = Environment.OSVersion.Version
            Return {v.Major, v.Minor, v.Build, v.Revision}
        End Function
    End Class

End Class
End Namespace
