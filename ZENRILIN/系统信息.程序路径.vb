Namespace ZENRILIN
Partial Public Class 系统信息
    Partial Public NotInheritable Class 程序路径

        ''' <summary>程序的文件名称或标识 (App Paths 下的子项名)，全局程序路径.Remove 按它匹配 (系统信息.全局程序路径.集合.vb)</summary>
        Public ReadOnly Property 软件名称 As String
            Get
                Return _programName
            End Get
        End Property

    End Class
End Class
End Namespace
