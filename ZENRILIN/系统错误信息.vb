Namespace ZENRILIN
Partial Public Class 系统信息
    ''' <summary>
    ''' 一个 Win32 错误的代码和说明
    ''' </summary>
    Public Class 系统错误信息
        Public ErrorCode As Integer
        Public ErrorMessage As String
    End Class
End Class
End Namespace
