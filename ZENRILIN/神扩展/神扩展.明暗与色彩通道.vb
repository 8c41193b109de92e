Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' 明暗转透明度: the pixels' lightness becomes their alpha: with 暗度作为透明度 dark is clear, with
    ''' 亮度作为透明度 light is clear.
    ''' </summary>
    <Extension>
    Public Sub 明暗转透明度(图像 As Bitmap, 方式 As 图形图像.处理方式)
        逐像素处理(图像, Function(C, x, y)
                             Dim 灰 = (C.R * 299 + C.G * 587 + C.B * 114) \ 1000
                             Dim A = If(方式 = 图形图像.处理方式.暗度作为透明度, 灰, 255 - 灰)
                             Return Color.FromArgb(C.A * A \ 255, C)
                         End Function)
    End Sub

    ''' <summary>
    ''' Keeps only the chosen channels (黄 = red and green, 粉 = red and blue, 青 = green and blue) and
    ''' sets the others to 0.
    ''' </summary>
    Friend Sub 应用保留色彩通道(图像 As Bitmap, 通道 As 图形图像.色彩通道)
        Dim 红 = 通道 = 图形图像.色彩通道.红 OrElse 通道 = 图形图像.色彩通道.黄 OrElse 通道 = 图形图像.色彩通道.粉
        Dim 绿 = 通道 = 图形图像.色彩通道.绿 OrElse 通道 = 图形图像.色彩通道.黄 OrElse 通道 = 图形图像.色彩通道.青
        Dim 蓝 = 通道 = 图形图像.色彩通道.蓝 OrElse 通道 = 图形图像.色彩通道.粉 OrElse 通道 = 图形图像.色彩通道.青
        逐像素处理(图像, Function(C, x, y) Color.FromArgb(C.A, If(红, C.R, 0), If(绿, C.G, 0), If(蓝, C.B, 0)))
    End Sub

End Module
End Namespace
