' Builds a shadow for a bitmap from its non-transparent silhouette. 挖空投影 copies the image and
' turns every non-transparent pixel of the copy opaque black. It then runs that copy through
' CompressBitmap and ApplyBrightness, draws it at the given offset into a new bitmap, and draws
' the original on top at the origin. The pixel helpers treat the raw bytes as four-byte B, G, R, A
' groups, so they only fit 32-bit-per-pixel formats.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace ZENRILIN
Partial Public Class 图形图像
    ''' <summary>
    ''' 将图片中非透明的像素设为指定颜色
    ''' </summary>
    ''' <param name="b">处理的图片</param>
    ''' <param name="e">要设置的颜色</param>
    Private Shared Sub TintOpaquePixels(ByRef b As Bitmap, ByVal e As Color)
        ' The locked bytes are copied into a managed array and edited there. They are written back
        ' before UnlockBits, so that order must be kept.
        Dim bmData As BitmapData = b.LockBits(New Rectangle(0, 0, b.Width, b.Height), ImageLockMode.WriteOnly, b.PixelFormat)
        Dim z(bmData.Stride * bmData.Height - 1) As Byte
        Marshal.Copy(bmData.Scan0, z, 0, z.Length)
        Try
            ' The last start index is z.Length - 4, so every complete four-byte group, including
            ' the final pixel, is visited.
            Dim length As Integer = z.Length - 4
            Dim x As Integer = 0
            Do Until x > length
                Try
                    ' Only alpha is tested. Any alpha from 1 to 255 takes the colour's B, G and R,
                    ' while the pixel's own alpha is kept.
                    If z(x + 3) <> 0 Then
                        z(x) = e.B
                        z(x + 1) = e.G
                        z(x + 2) = e.R
                    End If
                Catch
                End Try
                x += 4
            Loop
        Catch ex As Exception
        End Try
        Marshal.Copy(z, 0, bmData.Scan0, z.Length)
        b.UnlockBits(bmData)
    End Sub
    ''' <summary>
    ''' 将非透明的像素设为不透明的黑色
    ''' </summary>
    ''' <param name="b">要进行处理的图片</param>
    Friend Shared Sub ClampAlphaChannel(ByRef b As Bitmap)
        Dim bmData As BitmapData = b.LockBits(New Rectangle(0, 0, b.Width, b.Height), ImageLockMode.ReadWrite, b.PixelFormat)
        Dim z(bmData.Stride * bmData.Height - 1) As Byte
        Marshal.Copy(bmData.Scan0, z, 0, z.Length)
        Try
            Dim length As Integer = z.Length - 4
            Dim x As Integer = 0
            Do Until x > length
                Try
                    ' Alpha 0 stays untouched, but alpha 128 of any colour becomes (0,0,0,255),
                    ' which gives a hard-edged opaque silhouette.
                    If z(x + 3) <> 0 Then
                        z(x) = 0
                        z(x + 1) = 0
                        z(x + 2) = 0
                        z(x + 3) = 255
                    End If
                Catch
                End Try
                x += 4
            Loop
        Catch ex As Exception
        End Try
        Marshal.Copy(z, 0, bmData.Scan0, z.Length)
        b.UnlockBits(bmData)
    End Sub
    ''' <summary>
    ''' 挖空投影
    ''' </summary>
    ''' <param name="要应用挖空投影特效的图像">要应用挖空投影特效的图像</param>
    ''' <param name="影子大小">影子的大小</param>
    ''' <param name="影子浓度">影子的浓度</param>
    ''' <param name="偏移量">偏移量</param>
    Public Shared Sub 挖空投影(ByRef 要应用挖空投影特效的图像 As Bitmap, ByVal 影子大小 As Integer, ByVal 影子浓度 As Integer, ByVal 偏移量 As Point)
        ' Any exception is swallowed. If it occurs before the final assignment, the caller keeps
        ' the original bitmap.
        Try
            Using bmp As New Bitmap(要应用挖空投影特效的图像)
                ' Clamping to 1..50 keeps d in 0.02..1; for example, density 25 gives 0.5.
                If 影子浓度 > 50 Then
                    影子浓度 = 50
                ElseIf 影子浓度 < 1 Then
                    影子浓度 = 1
                End If
                Using bitM1 As New Bitmap(要应用挖空投影特效的图像.Width, 要应用挖空投影特效的图像.Height)
                    Using gr2 As Graphics = Graphics.FromImage(bitM1)
                        gr2.DrawImage(要应用挖空投影特效的图像, New Rectangle(0, 0, 要应用挖空投影特效的图像.Width, 要应用挖空投影特效的图像.Height), New Rectangle(0, 0, 要应用挖空投影特效的图像.Width, 要应用挖空投影特效的图像.Height), GraphicsUnit.Pixel)
                    End Using
                    ClampAlphaChannel(bitM1)
                    ' CInt rounds half to even, so size 5 passes 2 and size 7 passes 4.
                    CT图形图像.CompressBitmap(bitM1, CInt(影子大小 / 2))
                    Dim d As Double
                    Try
                        d = 影子浓度 / 50
                    Catch ex As Exception
                    End Try
                    CT图形图像.ApplyBrightness(bitM1, CSng(d))
                    ' bm is not disposed because it becomes the caller's bitmap through the ByRef
                    ' parameter.
                    Dim bm As New Bitmap(要应用挖空投影特效的图像.Width, 要应用挖空投影特效的图像.Height)
                    Using gr As Graphics = Graphics.FromImage(bm)
                        gr.DrawImage(bitM1, New Rectangle(偏移量.X, 偏移量.Y, 要应用挖空投影特效的图像.Width, 要应用挖空投影特效的图像.Height), New Rectangle(0, 0, 要应用挖空投影特效的图像.Width, 要应用挖空投影特效的图像.Height), GraphicsUnit.Pixel)
                        CT图形图像.CopyBitmapPixels(bm, bmp)
                        ' The untouched copy is drawn last at (0,0), so it covers the offset
                        ' shadow.
                        gr.DrawImage(bmp, New Rectangle(0, 0, 要应用挖空投影特效的图像.Width, 要应用挖空投影特效的图像.Height), New Rectangle(0, 0, 要应用挖空投影特效的图像.Width, 要应用挖空投影特效的图像.Height), GraphicsUnit.Pixel)
                    End Using
                    要应用挖空投影特效的图像 = bm
                End Using
            End Using
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
