' Shared image helpers for this class: shifting brightness by editing locked bitmap bytes,
' rotating a bitmap about its centre by redrawing it, reading one pixel colour from a raw byte
' array, and building a 形状和路径 from a bitmap's outline path. The brightness and rotation routines
' take the bitmap ByRef, and the rotation replaces the caller's reference with a new bitmap.
' Errors are caught and swallowed, so failures leave the input as it was or return Empty or
' Nothing.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace ZENRILIN
Partial Friend Class CT图形图像

#Region "图形_图像处理"

#Region "旧路径信息"

    ''' <summary>
    ''' 增量调整图片的亮度
    ''' </summary>
    ''' <param name="bmp">原位图</param>
    ''' <param name="amount">
    ''' 需要增加的颜色。正增量会使图片变白。负增量会使图片变暗
    ''' <para>数值范围为-128至128</para></param>
    Friend Shared Sub AdjustBrightness(ByRef bmp As Bitmap, ByVal amount As Integer)
        ' Clamp the shift to -128..128, so 200 becomes 128.
        If amount < -128 Then
            amount = -128
        ElseIf amount > 128 Then
            amount = 128
        End If

        ' 锁定位图数据
        Dim BitmapData As BitmapData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadWrite, bmp.PixelFormat)
        ' Bits per pixel integer-divided by 8: 32bpp gives 4, 24bpp gives 3, and formats below 8
        ' bits give 0.
        Dim bytesPerPixel As Integer = System.Drawing.Image.GetPixelFormatSize(bmp.PixelFormat) \ 8
        Dim pixelBytes() As Byte
        ' The buffer spans whole strides, so it includes any row padding.
        ReDim pixelBytes(BitmapData.Stride * BitmapData.Height - 1)

        Marshal.Copy(BitmapData.Scan0, pixelBytes, 0, pixelBytes.Length) ' 复制锁定的位图数据

        Dim sumB As Integer
        Dim sumR As Integer
        Dim sumG As Integer

        Try
            ' Sub-byte formats get a zero step, so the method leaves here, and Finally still
            ' unlocks the bits.
            If bytesPerPixel < 1 Then Exit Sub
            ' Stepping by the pixel size keeps i at the start of a pixel, and the upper bound
            ' leaves room for that whole pixel.
            For i As Integer = 0 To pixelBytes.Length - bytesPerPixel Step bytesPerPixel
                Try
                    ' Each of the first three bytes of a pixel is shifted and clamped, so 230 + 50
                    ' = 280 becomes 255 and 30 - 50 becomes 0; the fourth byte is untouched.
                    sumB = CInt(pixelBytes(i)) + amount
                    sumR = CInt(pixelBytes(i + 1)) + amount
                    sumG = CInt(pixelBytes(i + 2)) + amount

                    If sumB < 0 Then
                        sumB = 0
                    ElseIf sumB > 255 Then
                        sumB = 255
                    End If
                    If sumR < 0 Then
                        sumR = 0
                    ElseIf sumR > 255 Then
                        sumR = 255
                    End If
                    If sumG < 0 Then
                        sumG = 0
                    ElseIf sumG > 255 Then
                        sumG = 255
                    End If
                    pixelBytes(i) = CByte(sumB)
                    pixelBytes(i + 1) = CByte(sumR)
                    pixelBytes(i + 2) = CByte(sumG)
                Catch ex As Exception
                End Try
            Next
            ' The edited bytes are written back only after the whole loop finishes.
            Marshal.Copy(pixelBytes, 0, BitmapData.Scan0, pixelBytes.Length) ' 写回位图数据
        Catch ex As Exception
        Finally
            bmp.UnlockBits(BitmapData)
        End Try
    End Sub

    ''' <summary>
    ''' 以图片中心为原点按角度旋转图片
    ''' </summary>
    Friend Shared Sub TileBitmap(ByRef bmp As Bitmap, ByVal angle As Integer)
        Try
            Dim imageSize As Size = New Size(bmp.Width, bmp.Height)
            Dim rotated As Bitmap = New Bitmap(imageSize.Width, imageSize.Height)
            ' Odd sizes round the half up, so a width of 101 gives 51.
            Dim halfWidth As Integer = bmp.Width \ 2
            Dim halfHeight As Integer = bmp.Height \ 2
            If bmp.Width Mod 2 <> 0 Then halfWidth = halfWidth + 1
            If bmp.Height Mod 2 <> 0 Then halfHeight = halfHeight + 1

            Dim gr As Graphics = Graphics.FromImage(rotated)
            Try
                ' Move the origin to the centre and rotate by angle degrees, then draw the image
                ' offset by minus the half sizes so its centre lands on that origin.
                gr.TranslateTransform(halfWidth, halfHeight)
                gr.RotateTransform(angle)
                ' The target keeps the source size, so rotated corners outside it are clipped.
                gr.DrawImage(bmp, New Rectangle(0 - halfWidth, 0 - halfHeight, imageSize.Width, imageSize.Height), New Rectangle(0, 0, imageSize.Width, imageSize.Height), GraphicsUnit.Pixel)
            Finally
                If gr IsNot Nothing Then
                    gr.Dispose()
                End If
            End Try

            Try
                bmp = Nothing
                ' Because bmp is ByRef, the caller's variable now refers to the rotated bitmap.
                bmp = rotated
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Expects a Byte array with tightly packed rows: offset = (Y·width + X)·bytesPerPixel, so
    ''' point (2,1) with width 10 gives 48. Bytes at offset..offset+3 are read as blue, green, red,
    ''' alpha. Out-of-range points or a failed cast yield Color.Empty.
    ''' </summary>
    Friend Shared Function GetPixelColor(ByVal data As Object, ByVal pt As Point, ByVal width As Integer, Optional ByVal bytesPerPixel As Integer = 4) As Color
        Dim ManagedColor = Color.Empty
        Dim colOffset = 0
        Dim argb(3) As Byte
        Dim rowOffset = 0
        Try
            '增加行
            rowOffset = (pt.Y * bytesPerPixel * width)
            '增加列
            colOffset = (pt.X * bytesPerPixel)
            '如果增加的数据长度在范围内
            If colOffset + rowOffset <= DirectCast(data, Array).Length - bytesPerPixel Then
                argb(3) = CType(data, Byte())(rowOffset + colOffset + 3)
                argb(2) = CType(data, Byte())(rowOffset + colOffset + 2)
                argb(1) = CType(data, Byte())(rowOffset + colOffset + 1)
                argb(0) = CType(data, Byte())(rowOffset + colOffset)

                '以ARGB模式的颜色表示像素
                ManagedColor = Color.FromArgb(argb(3), argb(2), argb(1), argb(0))
            End If
        Catch ex As Exception
            ManagedColor = Color.Empty
        End Try
        Return ManagedColor
    End Function

    ''' <summary>
    ''' Casts source to Bitmap, traces its outline with tolerance, and wraps the path and its region
    ''' with mode in a 形状和路径. Any failure returns Nothing.
    ''' </summary>
    Friend Shared Function CreateShapeFromBitmap(ByVal source As Object, Optional ByVal tolerance As Single = 0.2F, Optional ByVal mode As Integer = 1) As 形状和路径
        Dim h As 形状和路径
        Dim ipath As GraphicsPath
        Dim iregion As Region
        Try
            iregion = Nothing
            ipath = CreateOutlinePath(CType(source, Bitmap), tolerance)
            iregion = New Region(ipath)
            h = New 形状和路径(iregion, ipath, mode)
        Catch ex As Exception
            h = Nothing
        End Try
        Return h
    End Function

#End Region
#End Region

End Class
End Namespace
