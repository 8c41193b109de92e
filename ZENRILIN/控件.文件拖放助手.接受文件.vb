' The member of 控件.文件拖放助手 (控件.文件拖放助手.vb) its drag check reads but no file declares.
Namespace ZENRILIN
    Partial Public Class 控件
        Partial Public Class 文件拖放助手
            ''' <summary>The accepted file extensions (lower case, e.g. ".txt"); an entry naming every type accepts all files.</summary>
            Public ReadOnly 文件 As New List(Of String)
        End Class
    End Class
End Namespace
