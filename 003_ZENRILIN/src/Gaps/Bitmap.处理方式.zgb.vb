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

End Module
End Namespace
