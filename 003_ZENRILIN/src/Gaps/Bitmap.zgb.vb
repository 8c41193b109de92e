Imports System.Drawing.Imaging
Imports System.Runtime.CompilerServices

Namespace ZENRILIN.神扩展
Partial Public Module 神扩展

    ''' <summary>
    ''' 图像透明度: a new 32-bit image of 原图 drawn with the given opacity (0 clear … 1 as is),
    ''' the frame the fade runners (___.59.vb) show for each percent.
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
    ''' the step 透明 (___/_______.vb) runs on its copy.
    ''' </summary>
    <Extension>
    Public Sub 应用透明度(图像 As Bitmap, 透明度 As Single)
        Using 帧 = 图像透明度(图像, 1 - 透明度), G = Graphics.FromImage(图像)
            G.Clear(Color.Transparent)
            G.DrawImageUnscaled(帧, 0, 0)
        End Using
    End Sub

End Module
End Namespace
