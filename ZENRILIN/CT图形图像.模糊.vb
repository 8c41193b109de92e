' Blurs a 32-bit ARGB bitmap in place by replacing each pixel with averages of neighbours sampled
' on square rings around it. CompressBitmap locks the pixels and copies them into a byte array. It
' then runs two passes that call ComputeBlockAverages for each 4-byte pixel and write the result
' straight back into that same array. Finally it copies the array back and unlocks. Because writes
' happen in place, later pixels in a pass read neighbours that were already blurred.
Imports System.Drawing.Imaging

Namespace ZENRILIN
Partial Friend Class CT图形图像
    ''' <summary>
    ''' The blur amount is clamped to 3..100 and then halved into a ring count, so the radius passed
    ''' on ranges from 1 to 50.
    ''' </summary>
    Friend Shared Sub CompressBitmap(ByRef b As Bitmap, ByVal 模糊量 As Integer)
        If 模糊量 < 3 Then 模糊量 = 3
        If 模糊量 > 100 Then 模糊量 = 100
        Dim bmd As New System.Drawing.Imaging.BitmapData

        bmd = b.LockBits(New Rectangle(0, 0, b.Width, b.Height), Imaging.ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)
        Dim bvb As Byte()
        Try
            ' VB array bounds are inclusive, so the buffer holds Stride*Height+1 bytes, and only
            ' the first Stride*Height are copied in and back out.
            bvb = New Byte(bmd.Stride * bmd.Height) {}
            System.Runtime.InteropServices.Marshal.Copy(bmd.Scan0, bvb, 0, bvb.Length - 1)

            Dim ii As Integer = bmd.Stride
            Dim ji As Integer = bmd.Height
            Dim idx(3) As Integer
            ' Bytes per pixel: for 32bpp ARGB the stride equals Width*4, so this is 4, matching
            ' the fixed 4-byte horizontal step used in ComputeBlockAverages.
            Dim co As Integer = CInt(bmd.Stride / bmd.Width)
            Try
                ' Two passes strengthen the blur, since the second pass averages the output of the
                ' first.
                For n As Integer = 1 To 2
                    ' Starting at co skips the first pixel, whose bytes are left as they were.
                    For j As Integer = co To bvb.Length - co Step co
                        ' A failure on one pixel is swallowed, so that pixel keeps its current
                        ' bytes and the pass continues.
                        Try
                            '取出中间的像素
                            idx = ComputeBlockAverages(j, ii, bvb, 模糊量 \ 2)
                            bvb(j + 0) = idx(0)
                            bvb(j + 1) = idx(1)
                            bvb(j + 2) = idx(2)
                            bvb(j + 3) = idx(3)
                        Catch ex As Exception
                        End Try
                    Next
                Next

                System.Runtime.InteropServices.Marshal.Copy(bvb, 0, bmd.Scan0, bvb.Length - 1)
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        ' Every exception above is caught, so the bits are always unlocked.
        b.UnlockBits(bmd)
    End Sub


    ''' <summary>
    ''' Returns four per-byte averages for the pixel starting at byte 位置, where 间隔 is the row stride
    ''' in bytes and 模糊量 is the number of rings sampled.
    ''' </summary>
    Private Shared Function ComputeBlockAverages(ByVal 位置 As Integer, ByVal 间隔 As Integer, ByVal BA As Object, ByVal 模糊量 As Integer) As Integer()

        Dim 上 As Integer
        Dim 下 As Integer
        Dim 左 As Integer
        Dim 右 As Integer
        Dim 左上 As Integer
        Dim 右上 As Integer
        Dim 左下 As Integer
        Dim 右下 As Integer

        Dim a As Integer
        Dim b As Integer
        Dim g As Integer
        Dim r As Integer

        Dim 值1 As Integer
        Dim 值2 As Integer
        Dim 值3 As Integer
        Dim 值4 As Integer
        Dim 值5 As Integer
        Dim 值6 As Integer
        Dim 值7 As Integer
        Dim 值8 As Integer

        Dim x As Integer   '取向
        ' 最大 caps sample offsets, leaving 模糊量 squared bytes of headroom at the end of the buffer.
        Dim 最大 As Integer

        最大 = DirectCast(BA, Array).Length - 模糊量 * 模糊量

        ' Ring x samples the eight pixels x rows and/or x columns away; e.g. with stride 40 at 位置
        ' 440 and x=1, 上=400, 左=436 and 右上=404. Column steps are plain byte arithmetic, so near a
        ' row edge they land in the adjacent row.
        For x = 1 To 模糊量
            上 = 位置 - 间隔 * x
            下 = 位置 + 间隔 * x
            左 = 位置 - 4 * x
            右 = 位置 + 4 * x
            左上 = 位置 - 间隔 * x - 4 * x
            右上 = 位置 - 间隔 * x + 4 * x
            左下 = 位置 + 间隔 * x - 4 * x
            右下 = 位置 + 间隔 * x + 4 * x

            ' Offsets before the buffer start are pinned to byte 0.
            If 上 < 0 Then 上 = 0
            If 下 < 0 Then 下 = 0
            If 左 < 0 Then 左 = 0
            If 右 < 0 Then 右 = 0
            If 左上 < 0 Then 左上 = 0
            If 右上 < 0 Then 右上 = 0
            If 左下 < 0 Then 左下 = 0
            If 右下 < 0 Then 右下 = 0

            ' An offset past 最大 is replaced by 最大 or by its already-clamped partner (下 by 上, 右 by
            ' 左, and so on).
            If 上 > 最大 Then 上 = 最大
            If 下 > 最大 Then 下 = 上
            If 左 > 最大 Then 左 = 最大
            If 右 > 最大 Then 右 = 左
            If 左上 > 最大 Then 左上 = 最大
            If 右上 > 最大 Then 右上 = 左上
            If 左下 > 最大 Then 左下 = 左上
            If 右下 > 最大 Then 右下 = 右上

            值1 = DirectCast(BA, Byte())(上)
            值2 = DirectCast(BA, Byte())(下)
            值3 = DirectCast(BA, Byte())(左)
            值4 = DirectCast(BA, Byte())(右)
            值5 = DirectCast(BA, Byte())(左上)
            值6 = DirectCast(BA, Byte())(右上)
            值7 = DirectCast(BA, Byte())(左下)
            值8 = DirectCast(BA, Byte())(右下)
            ' Each ring contributes the integer mean of its eight samples at byte offset 0; the
            ' blocks below repeat this for offsets 1 to 3.
            a = a + (值1 + 值2 + 值3 + 值4 + 值5 + 值6 + 值7 + 值8) \ 8

            值1 = DirectCast(BA, Byte())(上 + 1)
            值2 = DirectCast(BA, Byte())(下 + 1)
            值3 = DirectCast(BA, Byte())(左 + 1)
            值4 = DirectCast(BA, Byte())(右 + 1)
            值5 = DirectCast(BA, Byte())(左上 + 1)
            值6 = DirectCast(BA, Byte())(右上 + 1)
            值7 = DirectCast(BA, Byte())(左下 + 1)
            值8 = DirectCast(BA, Byte())(右下 + 1)
            b = b + (值1 + 值2 + 值3 + 值4 + 值5 + 值6 + 值7 + 值8) \ 8

            值1 = DirectCast(BA, Byte())(上 + 2)
            值2 = DirectCast(BA, Byte())(下 + 2)
            值3 = DirectCast(BA, Byte())(左 + 2)
            值4 = DirectCast(BA, Byte())(右 + 2)
            值5 = DirectCast(BA, Byte())(左上 + 2)
            值6 = DirectCast(BA, Byte())(右上 + 2)
            值7 = DirectCast(BA, Byte())(左下 + 2)
            值8 = DirectCast(BA, Byte())(右下 + 2)
            g = g + (值1 + 值2 + 值3 + 值4 + 值5 + 值6 + 值7 + 值8) \ 8

            值1 = DirectCast(BA, Byte())(上 + 3)
            值2 = DirectCast(BA, Byte())(下 + 3)
            值3 = DirectCast(BA, Byte())(左 + 3)
            值4 = DirectCast(BA, Byte())(右 + 3)
            值5 = DirectCast(BA, Byte())(左上 + 3)
            值6 = DirectCast(BA, Byte())(右上 + 3)
            值7 = DirectCast(BA, Byte())(左下 + 3)
            值8 = DirectCast(BA, Byte())(右下 + 3)
            ' After the loop each sum holds 模糊量 ring means, one sum per byte offset.
            r = r + (值1 + 值2 + 值3 + 值4 + 值5 + 值6 + 值7 + 值8) \ 8
        Next

        ' Zero sums are raised to 1 before the division.
        If a = 0 Then a = 1
        If b = 0 Then b = 1
        If g = 0 Then g = 1
        If r = 0 Then r = 1

        ' Dividing by the ring count gives the mean of the ring means; e.g. ring means 90, 60 and
        ' 30 with 模糊量=3 give 180\3 = 60. Each result stays within 0..255 because every ring mean
        ' does.
        Return ({a \ 模糊量, b \ 模糊量, g \ 模糊量, r \ 模糊量})

    End Function
End Class
End Namespace
