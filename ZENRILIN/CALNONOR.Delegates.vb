' Event delegates of CALNONOR and its nested classes; signatures as their RaiseEvent calls pass them.
Namespace ZENRILIN
    Partial Class CALNONOR

        ''' <summary>
        ''' Sets the callback shapes for the events of the control and of its nested 变量, 变量集合 and
        ''' 变量绑定类 types. 请求图像 passes its Bitmap ByRef, so a handler can hand an image back to the
        ''' code that raised it.
        ''' </summary>
        Public Delegate Sub 请求图像EventHandler(sender As Object, 地址 As String, ByRef 图像 As Bitmap)
        Public Delegate Sub 文本更改EventHandler(sender As Object, 原文本 As String, 编辑对象 As Object)
        Public Delegate Sub 点击链接EventHandler(sender As Object, 链接 As CT图形图像.彩色文字图像.链接)
        Public Delegate Sub 点击图像链接EventHandler(sender As Object, 图像链接 As CT图形图像.彩色文字图像.图像链接)
        Public Delegate Sub 在对象上悬停EventHandler(sender As Object, 信息 As 悬停信息)
        Public Delegate Sub 已从对象上移出鼠标EventHandler(sender As Object)
        Public Delegate Sub 鼠标移入对象EventHandler(sender As Object, 信息 As 悬停信息)
        ''' <summary>
        ''' Unlike the others, it passes no sender, only the edited link.
        ''' </summary>
        Public Delegate Sub 完成变量编辑EventHandler(链接 As CT图形图像.彩色文字图像.链接编辑)
        ''' <summary>
        ''' Private, so only code inside CALNONOR can create or call it.
        ''' </summary>
        Private Delegate Sub RaiseEvent_Hovers(信息 As 悬停信息)

        Partial Public NotInheritable Class 变量
            Friend Delegate Sub UpdateEventHandler()
        End Class

        Partial Public NotInheritable Class 变量集合
            Public Delegate Sub ValueChangedEventHandler()
        End Class

        Partial Public NotInheritable Class 变量绑定类
            Public Delegate Sub ValueChangedEventHandler()
        End Class

    End Class
End Namespace
