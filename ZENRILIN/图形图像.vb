' Shadow effects for bitmaps. 投影 builds a shadow from a copy of the image, shifts it by an offset
' and draws the original over it into a new bitmap that replaces the caller's reference. 挖空投影
' instead turns the caller's bitmap itself into the shadow and draws the untouched copy back at
' the same position. Both run the same chain of ClampAlphaChannel, CompressBitmap and
' ApplyBrightness, and both silently swallow any exception.
Namespace ZENRILIN
    Partial Public Class 图形图像

        ''' <summary>
        ''' 为图像应用投影特效
        ''' </summary>
        ''' <param name="要应用投影特效的图像">要应用特效的图像</param>
        ''' <param name="影子大小">影子大小</param>
        ''' <param name="影子浓度">影子浓度，范围1~50</param>
        ''' <param name="偏移量">影子偏移量</param>
        Public Shared Sub 投影(ByRef 要应用投影特效的图像 As Bitmap, 影子大小 As Integer, 影子浓度 As Integer, 偏移量 As Point)
            Try
                ' The copy keeps the original pixels so they can be drawn on top once the shadow
                ' is built.
                Using 结果 As New Bitmap(要应用投影特效的图像)
                    ' Density is clamped to 1..50; for example 80 becomes 50, which gives a
                    ' brightness factor of 1.0 below.
                    If 影子浓度 > 50 Then
                        影子浓度 = 50
                    ElseIf 影子浓度 < 1 Then
                        影子浓度 = 1
                    End If
                    Using 临时图片 As New Bitmap(要应用投影特效的图像.Width, 要应用投影特效的图像.Height)
                        Using 图形处理器 As Graphics = Graphics.FromImage(临时图片)
                            图形处理器.DrawImage(要应用投影特效的图像, New Rectangle(0, 0, 要应用投影特效的图像.Width, 要应用投影特效的图像.Height), New Rectangle(0, 0, 要应用投影特效的图像.Width, 要应用投影特效的图像.Height), GraphicsUnit.Pixel)
                        End Using
                        ClampAlphaChannel(临时图片)
                        ' CInt rounds half the shadow size to the nearest even number, so a size
                        ' of 9 gives 4.5, which becomes 4.
                        CT图形图像.CompressBitmap(临时图片, CInt(影子大小 / 2))
                        Dim 影子浓度放大 As Double
                        Try
                            影子浓度放大 = 影子浓度 / 50
                        Catch ex As Exception
                        End Try
                        ' A density of 25 gives 25 / 50 = 0.5 as the brightness factor.
                        CT图形图像.ApplyBrightness(临时图片, CSng(影子浓度放大))
                        Dim 图片 As New Bitmap(要应用投影特效的图像.Width, 要应用投影特效的图像.Height)
                        ' The shadow is drawn first at the offset, then the original at the origin
                        ' so it covers the shadow; shadow parts pushed past the canvas are
                        ' clipped.
                        Using 背景图形 As Graphics = Graphics.FromImage(图片)
                            背景图形.DrawImage(临时图片, New Rectangle(偏移量.X, 偏移量.Y, 要应用投影特效的图像.Width, 要应用投影特效的图像.Height), New Rectangle(0, 0, 要应用投影特效的图像.Width, 要应用投影特效的图像.Height), GraphicsUnit.Pixel)
                            背景图形.DrawImage(结果, New Rectangle(0, 0, 要应用投影特效的图像.Width, 要应用投影特效的图像.Height), New Rectangle(0, 0, 要应用投影特效的图像.Width, 要应用投影特效的图像.Height), GraphicsUnit.Pixel)
                        End Using
                        要应用投影特效的图像 = 图片
                    End Using
                End Using
            Catch ex As Exception
            End Try
        End Sub


        ''' <summary>
        ''' 为图像应用挖空投影特效
        ''' </summary>
        ''' <param name="要应用挖空投影特效的图像">要应用特效的图像</param>
        ''' <param name="影子大小">影子大小</param>
        ''' <param name="影子浓度">影子浓度，范围1~50</param>
        Public Shared Sub 挖空投影(ByRef 要应用挖空投影特效的图像 As Bitmap, 影子大小 As Integer, 影子浓度 As Integer)
            Try
                ' Unlike 投影, the caller's bitmap itself becomes the shadow, so this copy is the
                ' only record of the original pixels.
                Using 结果 As New Bitmap(要应用挖空投影特效的图像)
                    If (影子浓度 > 50) Then 影子浓度 = 50
                    If (影子浓度 < 1) Then 影子浓度 = 1
                    ClampAlphaChannel(要应用挖空投影特效的图像)
                    CT图形图像.CompressBitmap(要应用挖空投影特效的图像, CInt(影子大小 / 2))
                    Dim 影子浓度放大 As Double
                    Try
                        影子浓度放大 = 影子浓度 / 50
                    Catch ex As Exception
                    End Try
                    CT图形图像.ApplyBrightness(要应用挖空投影特效的图像, CSng(影子浓度放大))
                    CT图形图像.CopyBitmapPixels(要应用挖空投影特效的图像, 结果)
                    ' The copy is drawn at the origin with no offset, so the shadow shows only
                    ' where the original leaves it uncovered.
                    Using 图形处理器 As Graphics = Graphics.FromImage(要应用挖空投影特效的图像)
                        图形处理器.DrawImage(结果, New Rectangle(0, 0, 要应用挖空投影特效的图像.Width, 要应用挖空投影特效的图像.Height), New Rectangle(0, 0, 要应用挖空投影特效的图像.Width, 要应用挖空投影特效的图像.Height), GraphicsUnit.Pixel)
                    End Using
                End Using
            Catch ex As Exception
            End Try
        End Sub
    End Class
End Namespace
