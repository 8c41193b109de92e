Imports System.Drawing.Imaging
Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' 图像透明度: a new 32-bit image of 原图 drawn with the given opacity (0 clear … 1 as is),
    ''' the frame the fade runners (神扩展.枚举.vb) show for each percent.
    ''' </summary>
    Public Function 图像透明度(原图 As Bitmap, 不透明度 As Single) As Bitmap
        Dim 结果 As New Bitmap(原图.Width, 原图.Height, PixelFormat.Format32bppArgb)
        Dim 矩阵 As New ColorMatrix With {.Matrix33 = Math.Max(0.0F, Math.Min(1.0F, 不透明度))}
        Using 属性 As New ImageAttributes, G = Graphics.FromImage(结果)
            属性.SetColorMatrix(矩阵)
            G.DrawImage(原图, New Rectangle(0, 0, 原图.Width, 原图.Height), 0, 0, 原图.Width, 原图.Height, GraphicsUnit.Pixel, 属性)
        End Using
        Return 结果
    End Function

    ''' <summary>
    ''' 应用透明度: makes the image itself more transparent, 透明度 from 0 (unchanged) to 1 (clear),
    ''' the step 透明 (神扩展/神扩展.图像处理.vb) runs on its copy.
    ''' </summary>
    <Extension>
    Public Sub 应用透明度(图像 As Bitmap, 透明度 As Single)
        Using 帧 = 图像透明度(图像, 1 - 透明度), G = Graphics.FromImage(图像)
            G.Clear(Color.Transparent)
            G.DrawImageUnscaled(帧, 0, 0)
        End Using
    End Sub

    ''' <summary>
    ''' Runs 变换 on every pixel of the image in place (32-bit ARGB), the step the effect routines
    ''' below share.
    ''' </summary>
    Private Sub 逐像素处理(图像 As Bitmap, 变换 As Func(Of Color, Integer, Integer, Color))
        Dim 区域 As New Rectangle(0, 0, 图像.Width, 图像.Height)
        Dim 数据 = 图像.LockBits(区域, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        Try
            Dim 像素(数据.Stride * 数据.Height - 1) As Byte
            Runtime.InteropServices.Marshal.Copy(数据.Scan0, 像素, 0, 像素.Length)
            For y = 0 To 图像.Height - 1
                For x = 0 To 图像.Width - 1
                    Dim i = y * 数据.Stride + x * 4
                    Dim C = 变换(Color.FromArgb(像素(i + 3), 像素(i + 2), 像素(i + 1), 像素(i)), x, y)
                    像素(i) = C.B : 像素(i + 1) = C.G : 像素(i + 2) = C.R : 像素(i + 3) = C.A
                Next
            Next
            Runtime.InteropServices.Marshal.Copy(像素, 0, 数据.Scan0, 像素.Length)
        Finally
            图像.UnlockBits(数据)
        End Try
    End Sub

    Private Function 限幅(值 As Double) As Integer
        Return CInt(Math.Max(0, Math.Min(255, 值)))
    End Function

    ''' <summary>
    ''' 改变透明度: a copy of the image with every pixel's alpha set to 透明度 (0 … 255, clamped), the
    ''' frames of the fade animations (神扩展.淡入淡出.位图.vb).
    ''' </summary>
    <Extension>
    Public Function 改变透明度(图像 As Bitmap, 透明度 As Integer) As Bitmap
        Dim 结果 = CloneBitmap(图像, PixelFormat.Format32bppArgb)
        Dim A = 限幅(透明度)
        逐像素处理(结果, Function(C, x, y) Color.FromArgb(If(C.A = 0, 0, A), C))
        Return 结果
    End Function

    ''' <summary>
    ''' CloneBitmap: a copy of the whole image in the given pixel format.
    ''' </summary>
    Friend Function CloneBitmap(图像 As Bitmap, 像素格式 As PixelFormat) As Bitmap
        Return 图像.Clone(New Rectangle(0, 0, 图像.Width, 图像.Height), 像素格式)
    End Function

    ''' <summary>
    ''' SetOpacity: multiplies the image's alpha by 不透明度 (0 … 1) in place (神扩展.图像调整.vb, 神扩展.绘制图像.vb).
    ''' </summary>
    Friend Sub SetOpacity(图像 As Bitmap, 不透明度 As Single)
        图像.应用透明度(1 - 不透明度)
    End Sub

    ''' <summary>
    ''' Average brightness, hue and saturation of an image's pixels (神扩展.图像色彩与特效.vb).
    ''' </summary>
    Friend NotInheritable Class ImageStatistics
        Friend Shared Function Brightness(B As Bitmap) As Single
            Return 平均(B, Function(C) C.GetBrightness())
        End Function
        Friend Shared Function Level(B As Bitmap) As Single
            Return 平均(B, Function(C) C.GetHue())
        End Function
        Friend Shared Function Saturation(B As Bitmap) As Single
            Return 平均(B, Function(C) C.GetSaturation())
        End Function
        Private Shared Function 平均(B As Bitmap, 分量 As Func(Of Color, Single)) As Single
            Dim 和 As Double = 0
            Using 副本 = CloneBitmap(B, PixelFormat.Format32bppArgb)
                逐像素处理(副本, Function(C, x, y)
                                    和 += 分量(C)
                                    Return C
                                End Function)
            End Using
            Return CSng(和 / Math.Max(1, B.Width * B.Height))
        End Function
    End Class

    ''' <summary>
    ''' 获取平均色: the mean of all pixels' channels.
    ''' </summary>
    <Extension>
    Public Function 获取平均色(图像 As Bitmap) As Color
        Dim A, R, G, B As Double
        Using 副本 = CloneBitmap(图像, PixelFormat.Format32bppArgb)
            逐像素处理(副本, Function(C, x, y)
                                A += C.A : R += C.R : G += C.G : B += C.B
                                Return C
                            End Function)
        End Using
        Dim N = Math.Max(1, 图像.Width * 图像.Height)
        Return Color.FromArgb(限幅(A / N), 限幅(R / N), 限幅(G / N), 限幅(B / N))
    End Function

    ''' <summary>
    ''' 剪切成_圆形: makes everything outside the inscribed circle (moved in by 向内缩进) transparent.
    ''' </summary>
    <Extension>
    Public Sub 剪切成_圆形(图像 As Bitmap, Optional 向内缩进 As Integer = 0)
        Dim 缩进 = Math.Max(0, 向内缩进)
        Dim 半径X = 图像.Width / 2 - 缩进, 半径Y = 图像.Height / 2 - 缩进
        逐像素处理(图像, Function(C, x, y)
                             Dim dx = (x + 0.5 - 图像.Width / 2) / Math.Max(半径X, 0.5), dy = (y + 0.5 - 图像.Height / 2) / Math.Max(半径Y, 0.5)
                             Return If(dx * dx + dy * dy <= 1, C, Color.Transparent)
                         End Function)
    End Sub

    ''' <summary>
    ''' 绘制ICO图标: the image scaled to a 图标大小 square (16 … 256) as an icon.
    ''' </summary>
    <Extension>
    Public Function 绘制ICO图标(图像 As Bitmap, Optional 图标大小 As Integer = 64) As Icon
        Dim 边长 = Math.Max(16, Math.Min(256, 图标大小))
        Using 方图 As New Bitmap(图像, 边长, 边长)
            Return Icon.FromHandle(方图.GetHicon())
        End Using
    End Function

    ''' <summary>
    ''' 缩放图像: a copy scaled so that its longer side is 限定范围, keeping the aspect ratio.
    ''' </summary>
    <Extension>
    Public Function 缩放图像(图像 As Bitmap, 限定范围 As Integer) As Bitmap
        Dim 比例 = 限定范围 / Math.Max(图像.Width, 图像.Height)
        Return New Bitmap(图像, Math.Max(1, CInt(图像.Width * 比例)), Math.Max(1, CInt(图像.Height * 比例)))
    End Function

    ''' <summary>
    ''' Compares two images pixel by pixel (对比图 scaled to the source's size): pixels whose channels all
    ''' differ by at most 容差0_200 / 2 are "the same". 相同处填充 chooses which ones get 填充颜色.
    ''' </summary>
    Private Function 对比填充(源图 As Bitmap, 对比图 As Bitmap, 容差0_200 As Integer, 填充颜色 As Color, 相同处填充 As Boolean) As Bitmap
        Dim 结果 = CloneBitmap(源图, PixelFormat.Format32bppArgb)
        Dim 容差 = Math.Max(0, Math.Min(200, 容差0_200)) / 2
        Using 对比 As New Bitmap(对比图, 源图.Width, 源图.Height)
            Dim 对比像素 = CloneBitmap(对比, PixelFormat.Format32bppArgb)
            Dim 颜色表(源图.Width * 源图.Height - 1) As Color
            逐像素处理(对比像素, Function(C, x, y)
                                   颜色表(y * 源图.Width + x) = C
                                   Return C
                               End Function)
            对比像素.Dispose()
            逐像素处理(结果, Function(C, x, y)
                                 Dim D = 颜色表(y * 源图.Width + x)
                                 Dim 相同 = Math.Abs(CInt(C.R) - D.R) <= 容差 AndAlso Math.Abs(CInt(C.G) - D.G) <= 容差 AndAlso Math.Abs(CInt(C.B) - D.B) <= 容差
                                 Return If(相同 = 相同处填充, 填充颜色, C)
                             End Function)
        End Using
        Return 结果
    End Function

    <Extension>
    Public Function 处理对比图交集(源图 As Bitmap, 对比图 As Bitmap, 容差0_200 As Integer, 填充颜色 As Color) As Bitmap
        Return 对比填充(源图, 对比图, 容差0_200, 填充颜色, True)
    End Function

    <Extension>
    Public Function 处理对比图差集(源图 As Bitmap, 对比图 As Bitmap, 容差0_200 As Integer, 填充颜色 As Color) As Bitmap
        Return 对比填充(源图, 对比图, 容差0_200, 填充颜色, False)
    End Function

    ''' <summary>
    ''' 填充区域: a copy of the image with 区域 filled with one colour.
    ''' </summary>
    <Extension>
    Public Function 填充区域(图像 As Bitmap, 区域 As Rectangle, 颜色 As Color) As Bitmap
        Dim 结果 = CloneBitmap(图像, PixelFormat.Format32bppArgb)
        逐像素处理(结果, Function(C, x, y) If(区域.Contains(x, y), 颜色, C))
        Return 结果
    End Function

    <Extension>
    Public Function 克隆为位图(图像 As Image) As Image
        Return New Bitmap(图像)
    End Function

    ''' <summary>
    ''' 添加外发光: a halo of 光晕颜色 around the opaque shape, 光晕大小 pixels wide, strength 光晕浓度
    ''' (0 … 255); with 挖空处理 only the halo is kept.
    ''' </summary>
    <Extension>
    Public Sub 添加外发光(图像 As Bitmap, 光晕颜色 As Color, 光晕大小 As Integer, 光晕浓度 As Integer, Optional 挖空处理 As Boolean = False)
        Dim 光晕 = CloneBitmap(图像, PixelFormat.Format32bppArgb)
        逐像素处理(光晕, Function(C, x, y) Color.FromArgb(C.A * 限幅(光晕浓度) \ 255, 光晕颜色))
        CT图形图像.CompressBitmap(光晕, Math.Max(3, 光晕大小 * 2))
        Using G = Graphics.FromImage(图像)
            Dim 原图 = If(挖空处理, Nothing, CloneBitmap(图像, PixelFormat.Format32bppArgb))
            G.Clear(Color.Transparent)
            G.DrawImageUnscaled(光晕, 0, 0)
            If 原图 IsNot Nothing Then G.DrawImageUnscaled(原图, 0, 0) : 原图.Dispose()
        End Using
        光晕.Dispose()
    End Sub

    ''' <summary>
    ''' 叠加透明遮罩: multiplies each pixel's alpha by the mask's alpha at that place (mask scaled to fit).
    ''' </summary>
    <Extension>
    Public Sub 叠加透明遮罩(图像 As Bitmap, 透明遮罩 As Bitmap)
        Using 遮罩 As New Bitmap(透明遮罩, 图像.Width, 图像.Height)
            Dim 透明表(图像.Width * 图像.Height - 1) As Integer
            Dim 副本 = CloneBitmap(遮罩, PixelFormat.Format32bppArgb)
            逐像素处理(副本, Function(C, x, y)
                                 透明表(y * 图像.Width + x) = C.A
                                 Return C
                             End Function)
            副本.Dispose()
            逐像素处理(图像, Function(C, x, y) Color.FromArgb(C.A * 透明表(y * 图像.Width + x) \ 255, C))
        End Using
    End Sub

    ''' <summary>
    ''' 单色灰度: black and white; pixels brighter than 分量值 (0 … 255) become white, the others black.
    ''' </summary>
    <Extension>
    Public Sub 单色灰度(图像 As Bitmap, 分量值 As Integer)
        逐像素处理(图像, Function(C, x, y)
                             Dim 灰 = (C.R * 299 + C.G * 587 + C.B * 114) \ 1000
                             Return Color.FromArgb(C.A, If(灰 > 分量值, Color.White, Color.Black))
                         End Function)
    End Sub

    ''' <summary>
    ''' 修改对比度: contrast by 分量值 (-100 … 100) around mid grey, then brightness by 亮度百分比
    ''' (-1 … 1 of full scale).
    ''' </summary>
    <Extension>
    Public Sub 修改对比度(图像 As Bitmap, 分量值 As Integer, Optional 亮度百分比 As Single = 0F)
        Dim 系数 = Math.Pow((100 + Math.Max(-100, Math.Min(100, 分量值))) / 100, 2)
        Dim 偏移 = 亮度百分比 * 255
        逐像素处理(图像, Function(C, x, y) Color.FromArgb(C.A, 限幅((C.R - 128) * 系数 + 128 + 偏移), 限幅((C.G - 128) * 系数 + 128 + 偏移), 限幅((C.B - 128) * 系数 + 128 + 偏移)))
    End Sub


    ''' <summary>
    ''' DrawStringOutline with a vertical gradient from 文字颜色1 to 文字颜色2, outlined in 描边颜色.
    ''' </summary>
    <Extension>
    Public Sub DrawStringOutline(G As Graphics, 文字 As String, 字体 As Font, 区域 As Rectangle, 文字颜色1 As Color, 文字颜色2 As Color, 描边颜色 As Color, Optional 对齐方式 As StringFormat = Nothing)
        Dim 格式 = If(对齐方式, New StringFormat)
        Using 描边 As New SolidBrush(描边颜色), 渐变 As New Drawing2D.LinearGradientBrush(区域, 文字颜色1, 文字颜色2, Drawing2D.LinearGradientMode.Vertical)
            For dx = -1 To 1
                For dy = -1 To 1
                    If dx <> 0 OrElse dy <> 0 Then G.DrawString(文字, 字体, 描边, New Rectangle(区域.X + dx, 区域.Y + dy, 区域.Width, 区域.Height), 格式)
                Next
            Next
            G.DrawString(文字, 字体, 渐变, 区域, 格式)
        End Using
    End Sub

    ''' <summary>
    ''' 调整色调为参考图像的最佳匹配色调: scales each colour channel in place so that the image's average
    ''' colour becomes the reference image's.
    ''' </summary>
    <Extension>
    Public Sub 调整色调为参考图像的最佳匹配色调(图像 As Bitmap, 参考图 As Bitmap)
        Dim 原 = 图像.获取平均色(), 参 = 参考图.获取平均色()
        Dim kR = 参.R / Math.Max(1, CInt(原.R)), kG = 参.G / Math.Max(1, CInt(原.G)), kB = 参.B / Math.Max(1, CInt(原.B))
        逐像素处理(图像, Function(C, x, y) Color.FromArgb(C.A, 限幅(C.R * kR), 限幅(C.G * kG), 限幅(C.B * kB)))
    End Sub

    ''' <summary>
    ''' The in-place steps the copying wrappers of 神扩展.图像色彩与特效.vb run on their copy.
    ''' </summary>
    Friend Sub 应用反色(图像 As Bitmap)
        逐像素处理(图像, Function(C, x, y) Color.FromArgb(C.A, 255 - C.R, 255 - C.G, 255 - C.B))
    End Sub

    ''' <summary>
    ''' Pixels whose channels are within 色彩容差百分比 % of 选定的颜色 become 替换成颜色; the alpha is compared and
    ''' replaced only with 处理透明通道.
    ''' </summary>
    Friend Sub 应用替换颜色(图像 As Bitmap, 选定的颜色 As Color, 替换成颜色 As Color, 色彩容差百分比 As Double, 处理透明通道 As Boolean)
        Dim 容差 = 255 * Math.Max(0, 色彩容差百分比) / 100
        逐像素处理(图像, Function(C, x, y)
                             Dim 近 = Math.Abs(CInt(C.R) - 选定的颜色.R) <= 容差 AndAlso Math.Abs(CInt(C.G) - 选定的颜色.G) <= 容差 AndAlso Math.Abs(CInt(C.B) - 选定的颜色.B) <= 容差 AndAlso (Not 处理透明通道 OrElse Math.Abs(CInt(C.A) - 选定的颜色.A) <= 容差)
                             If Not 近 Then Return C
                             Return If(处理透明通道, 替换成颜色, Color.FromArgb(C.A, 替换成颜色))
                         End Function)
    End Sub

    ''' <summary>
    ''' Multiplies the red, green and blue channels by the given percentages (100 keeps a channel).
    ''' </summary>
    Friend Sub 应用调整色调(图像 As Bitmap, 红色百分比 As Double, 绿色百分比 As Double, 蓝色百分比 As Double)
        逐像素处理(图像, Function(C, x, y) Color.FromArgb(C.A, 限幅(C.R * 红色百分比 / 100), 限幅(C.G * 绿色百分比 / 100), 限幅(C.B * 蓝色百分比 / 100)))
    End Sub

End Module
End Namespace
