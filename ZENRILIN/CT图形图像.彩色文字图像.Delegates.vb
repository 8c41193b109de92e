' Event delegates of CT图形图像.彩色文字图像; signatures as their RaiseEvent calls pass them.
Namespace ZENRILIN
    Partial Class CT图形图像
        Partial Public Class 彩色文字图像

            ''' <summary>
            ''' The MouseInChValue event of 彩色文字图像 is declared with this type, so each handler
            ''' receives the 数值调整 entry as its only argument.
            ''' </summary>
            Friend Delegate Sub MouseInChValueEventHandler(调整 As 数值调整)
            Friend Delegate Sub MouseOutChValueEventHandler(调整 As 数值调整)
            ''' <summary>
            ''' 图像 is ByRef, so a handler can assign a Bitmap, and the code raising the event sees
            ''' that assignment once the call returns.
            ''' </summary>
            Public Delegate Sub 请求Img元素EventHandler(键 As String, ByRef 图像 As Bitmap)
            Friend Delegate Sub 请求Img元素2EventHandler(键 As String, G As Graphics, 区域 As Rectangle)
            Friend Delegate Sub 创建链接EventHandler(链接 As 链接)
            Friend Delegate Sub 创建图像EventHandler(图像 As 图像信息)
            Friend Delegate Sub 创建图像链接EventHandler(图像链接 As 图像链接)
            Friend Delegate Sub 文本块可见性更改EventHandler(块 As 文本块)

        End Class
    End Class
End Namespace
