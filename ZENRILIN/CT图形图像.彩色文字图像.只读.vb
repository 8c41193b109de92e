' A member of CT图形图像.彩色文字图像 that CALNONOR calls but no file declares.
Namespace ZENRILIN
    Partial Friend Class CT图形图像
        Partial Public Class 彩色文字图像
            ''' <summary>The read-only switch CALNONOR.ReadOnly keeps on its renderer.</summary>
            Friend 只读 As Boolean
        End Class
    End Class
End Namespace
