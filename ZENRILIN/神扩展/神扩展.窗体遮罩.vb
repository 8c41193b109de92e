' Offers an awaitable module-level way to show an overlay on a host form by handing every argument
' to another routine.
Namespace ZENRILIN.神扩展
Partial Public Module 神扩展
    Public Async Function 显示窗体遮罩(宿主窗体 As Form, Optional 显示控件() As Control = Nothing, Optional 鼠标穿透 As Boolean = False, Optional 叠加图像 As Bitmap = Nothing, Optional 叠加图像左上角坐标x As Integer = 0, Optional 叠加图像左上角坐标y As Integer = 0, Optional 遮罩暗度百分比 As Single = 0.8, Optional 淡入效果 As Boolean = False, Optional 鼠标点击关闭遮罩 As Boolean = False, Optional Act As Func(Of 遮罩层, Task) = Nothing) As Task
		' Arguments pass through unchanged and in order, so callers who omit them get the defaults
		' declared here, such as 0.8 darkness.
		Await 控件.Form窗体.显示窗体遮罩(宿主窗体, 显示控件, 鼠标穿透, 叠加图像, 叠加图像左上角坐标x, 叠加图像左上角坐标y, 遮罩暗度百分比, 淡入效果, 鼠标点击关闭遮罩, Act)
	End Function
End Module
End Namespace
