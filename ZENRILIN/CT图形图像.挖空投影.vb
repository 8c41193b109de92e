' Builds a soft drop shadow or outline behind the opaque shapes of a bitmap. ResizeBitmapTiled
' copies the image and uses ProcessBitmapPixels to turn it into a solid black silhouette. It then
' blurs and fades that silhouette and draws it shifted by a point offset. CopyBitmapPixels cuts
' the original shape's footprint out of the shadow before the original is drawn back on top.
' Exceptions are swallowed, so a failure leaves the caller's bitmap unchanged.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace ZENRILIN
Partial Class CT图形图像

    '加上描边的PS字体过滤效果。b:处理图；i-点的坐标位置
    Friend Shared Sub ResizeBitmapTiled(ByRef b As Bitmap, e As Integer, g As Integer, i As Point)
        Try
            Using original As Bitmap = New Bitmap(b)
                ' Clamping keeps the opacity g/50 between 0.02 and 1.
                If g > 50 Then g = 50
                If g < 1 Then g = 1

                ' A new Bitmap(width, height) is 32bpp ARGB, so copying b into it gives the 4-byte
                ' pixels that ProcessBitmapPixels steps through.
                Using stroke As Bitmap = New Bitmap(b.Width, b.Height)
                    Using strokeGraphics As Graphics = Graphics.FromImage(stroke)
                        strokeGraphics.DrawImage(b, New Rectangle(0, 0, b.Width, b.Height), New Rectangle(0, 0, b.Width, b.Height), GraphicsUnit.Pixel)
                    End Using

                    Dim work As Bitmap = stroke
                    ProcessBitmapPixels(work)
                    work = stroke
                    ' CInt rounds halves to even: e=5 gives radius 2 and e=7 gives 4.
                    BitmapBlurrer.Invoke(work, CInt(e / 2), BitmapBlurrer.Blur)

                    Dim strength As Double
                    Try
                        strength = g / 50
                    Catch ex As Exception
                    End Try

                    work = stroke
                    ' For example, g=25 fades the blurred silhouette to half opacity.
                    InPlaceFader.Invoke(work, strength, InPlaceFader.WithOpacity)

                    Dim result As Bitmap = New Bitmap(b.Width, b.Height)
                    Using resultGraphics As Graphics = Graphics.FromImage(result)
                        ' The silhouette is offset by i, and whatever is moved past the canvas
                        ' edge is clipped.
                        resultGraphics.DrawImage(stroke, New Rectangle(i.X, i.Y, b.Width, b.Height), New Rectangle(0, 0, b.Width, b.Height), GraphicsUnit.Pixel)
                        ' Alpha is cleared wherever the original has any coverage, so the shadow
                        ' shows only outside its shape.
                        CopyBitmapPixels(result, original)
                        resultGraphics.DrawImage(original, New Rectangle(0, 0, b.Width, b.Height), New Rectangle(0, 0, b.Width, b.Height), GraphicsUnit.Pixel)
                    End Using

                    ' b is replaced only when every step succeeds, and the bitmap it held before
                    ' is not disposed here.
                    b = result
                End Using
            End Using
        Catch ex As Exception
        End Try
    End Sub

    Private Shared Sub ProcessBitmapPixels(ByRef b As Bitmap)
        Dim bits1 As BitmapData = New BitmapData()
        bits1 = b.LockBits(New Rectangle(0, 0, b.Width, b.Height), ImageLockMode.WriteOnly, b.PixelFormat)
        Dim pix As Byte() = New Byte(bits1.Stride * bits1.Height - 1) {}
        Marshal.Copy(bits1.Scan0, pix, 0, pix.Length)
        Try
            Dim formatWidth As Integer = pix.Length - 4
            ' In 32bpp ARGB memory the bytes run B, G, R, A, so index+3 is alpha; any pixel that
            ' is even slightly visible becomes opaque black.
            For index As Integer = 0 To formatWidth Step 4
                Try
                    If pix(index + 3) <> 0 Then
                        pix(index) = 0
                        pix(index + 1) = 0
                        pix(index + 2) = 0
                        pix(index + 3) = 255
                    End If
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
        ' The edited buffer must be copied back before UnlockBits, or the changes are lost.
        Marshal.Copy(pix, 0, bits1.Scan0, pix.Length)
        b.UnlockBits(bits1)
    End Sub

    '描边的图片。
    Friend Shared Sub CopyBitmapPixels(ByRef b As Bitmap, e As Object)
        ' Both bitmaps are read as 32bpp ARGB and matched by byte offset, so e is expected to have
        ' b's size; e is late-bound.
        Dim bits2 As BitmapData = New BitmapData()
        bits2 = b.LockBits(New Rectangle(0, 0, b.Width, b.Height), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
        Dim bits1 As BitmapData = New BitmapData()
        bits1 = e.LockBits(New Rectangle(0, 0, e.Width, e.Height), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
        Dim pix As Byte() = New Byte(bits2.Stride * bits2.Height - 1) {}
        Marshal.Copy(bits2.Scan0, pix, 0, pix.Length)
        Dim pix8 As Byte() = New Byte(bits1.Stride * bits1.Height - 1) {}
        Marshal.Copy(bits1.Scan0, pix8, 0, pix.Length)
        Try
            Dim formatWidth As Integer = pix.Length - 4
            For index As Integer = 0 To formatWidth Step 4
                Try
                    ' The colour bytes of b are kept, and only its alpha is zeroed.
                    If pix8(index + 3) > 0 Then
                        pix(index + 3) = 0
                    End If
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
        Marshal.Copy(pix, 0, bits2.Scan0, pix.Length)
        b.UnlockBits(bits2)
        e.UnlockBits(bits1)
    End Sub

End Class
End Namespace
