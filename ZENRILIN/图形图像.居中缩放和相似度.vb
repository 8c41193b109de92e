' Holds two independent shared bitmap helpers. The first fits a source image into a fixed-size
' canvas: an image that already fits is centred at its own size, and a larger one is scaled down
' by a single ratio that keeps its proportions, then centred. The second stretches one image to
' another's size, copies both as 32bpp ARGB bytes and returns the fraction of pixels whose blue,
' green and red bytes all differ by no more than a tolerance. Each helper swallows exceptions: the
' first returns a 1x1 bitmap and the second returns 0.
Imports System.Drawing.Imaging

Namespace ZENRILIN
Partial Public Class 图形图像
    ''' <summary>
    ''' 获取一个缩放的指定范围的居中图像.
    ''' </summary>
    ''' <param name="源图"></param>
    ''' <param name="限定宽度">截图的宽度</param>
    ''' <param name="限定高度">截图的高度</param>
    ''' <returns></returns>
    Public Shared Function 获取缩放指定范围的居中图像(ByVal 源图 As Bitmap, ByVal 限定宽度 As Integer, ByVal 限定高度 As Integer) As Bitmap
        ' Null input or an invalid canvas size ends in the catch block, which returns a blank 1x1
        ' bitmap rather than Nothing.
        Dim 结果图 As Bitmap = Nothing
        Try
            Dim 起x, 起y, 宽, 高 As Integer
            Dim 缩放比 As Double
            ' When the image already fits, it is centred without scaling; for example, 100x50 in
            ' 200x100 gives an offset of (50,25). CInt rounds halves to even.
            If 源图.Width <= 限定宽度 AndAlso 源图.Height <= 限定高度 Then
                ' A new Bitmap of this size starts fully transparent, so the uncovered margins
                ' stay transparent.
                Dim 新图 As New Bitmap(限定宽度, 限定高度)
                Using 新画布 As Graphics = Drawing.Graphics.FromImage(新图)
                    新画布.Clip = New Region(New Rectangle(0, 0, 限定宽度, 限定高度))
                    起x = CInt((限定宽度 - 源图.Width) / 2)
                    起y = CInt((限定高度 - 源图.Height) / 2)
                    新画布.DrawImage(源图, New Rectangle(起x, 起y, 源图.Width, 源图.Height), New Rectangle(0, 0, 源图.Width, 源图.Height), GraphicsUnit.Pixel)
                End Using
                结果图 = 新图
            Else
                Dim 新图1 As New Bitmap(限定宽度, 限定高度)
                Using 新画布 As Graphics = Drawing.Graphics.FromImage(新图1)
                    新画布.Clip = New Region(New Rectangle(0, 0, 限定宽度, 限定高度))
                    缩放比 = 1
                    ' Reaching this Else means at least one side is too large, so one of these
                    ' branches always replaces the initial ratio of 1. For example, 400x200 into
                    ' 200x200 compares 0.5 with 1, uses 0.5, draws 200x100 and places it at
                    ' (0,50).
                    If 源图.Width > 限定宽度 AndAlso 源图.Height > 限定高度 Then
                        '都大于
                        If 限定宽度 / 源图.Width <= 限定高度 / 源图.Height Then
                            '宽的缩放比更小, 则宽度缩放到限定宽度
                            缩放比 = 限定宽度 / 源图.Width
                        Else
                            '高的缩放比更小, 则高度缩放到限定高度
                            缩放比 = 限定高度 / 源图.Height
                        End If
                    ElseIf 源图.Width > 限定宽度 AndAlso 源图.Height <= 限定高度 Then
                        '宽大于, 高没大于, 则宽缩放到限定宽度
                        缩放比 = 限定宽度 / 源图.Width
                    ElseIf 源图.Width <= 限定宽度 AndAlso 源图.Height > 限定高度 Then
                        '宽没大于, 高大于, 则高缩放到限定高度
                        缩放比 = 限定高度 / 源图.Height
                    End If
                    宽 = CInt(源图.Width * 缩放比)
                    高 = CInt(源图.Height * 缩放比)
                    起x = CInt((限定宽度 - 宽) / 2)
                    起y = CInt((限定高度 - 高) / 2)
                    新画布.DrawImage(源图, New Rectangle(起x, 起y, 宽, 高), New Rectangle(0, 0, 源图.Width, 源图.Height), GraphicsUnit.Pixel)
                End Using
                结果图 = 新图1
            End If
        Catch ex As Exception
            结果图 = New Bitmap(1, 1)
        End Try
        Return 结果图
    End Function

#Region "图内找图(比色找图)"

    ''' <summary>
    ''' 对比2个图片的色差相似度
    ''' </summary>
    ''' <param name="源图">基图</param>
    ''' <param name="对比图">需要对比的图,会缩放到源图的大小</param>
    ''' <param name="容差0_200">各颜色分量最多可容忍的差值,范围0-200,推荐40 </param>
    ''' <returns>返回相似度0-1之间</returns>
    Public Shared Function 对比相似度(ByVal 源图 As Bitmap, ByVal 对比图 As Bitmap, ByVal 容差0_200 As Integer) As Single
        Try
            Dim curCompareBmp As Bitmap
            Dim mainSize As Drawing.Size
            Dim mainBmp As Bitmap
            Dim map, map2 As BitmapData '锁定位图数据
            Dim tempValue(), curRgb() As Byte        '保存颜色
            Dim w As Integer
            If 容差0_200 < 0 Then 容差0_200 = 0
            If 容差0_200 > 200 Then 容差0_200 = 200
            ' The copy is locked instead of the caller's bitmap, so the caller's image is never
            ' locked.
            curCompareBmp = New Bitmap(源图)
            mainSize = 源图.Size '源图大小
            mainBmp = New Bitmap(mainSize.Width, mainSize.Height) '创建图片
            Using g As Graphics = Drawing.Graphics.FromImage(mainBmp)
                g.Clip = New Region(New Rectangle(0, 0, mainSize.Width, mainSize.Height))
                ' The comparison image is stretched to exactly the source size, ignoring its
                ' aspect ratio.
                g.DrawImage(对比图, New Rectangle(0, 0, mainSize.Width, mainSize.Height), New Rectangle(0, 0, 对比图.Width, 对比图.Height), GraphicsUnit.Pixel)
            End Using
            ' Locking both images as Format32bppArgb gives 4 bytes per pixel in blue, green, red,
            ' alpha order.
            map2 = curCompareBmp.LockBits(New Rectangle(0, 0, mainSize.Width, mainSize.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
            map = mainBmp.LockBits(New Rectangle(0, 0, mainSize.Width, mainSize.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
            ' VB ReDim sets the upper bound, so each array holds Stride*Height+1 bytes, and the
            ' copy leaves the last byte at zero.
            ReDim tempValue(map2.Stride * map2.Height)   '源图数据,一维化
            ReDim curRgb(map.Stride * map.Height) '对比图数据
            Runtime.InteropServices.Marshal.Copy(map2.Scan0, tempValue, 0, tempValue.Length - 1)
            Runtime.InteropServices.Marshal.Copy(map.Scan0, curRgb, 0, curRgb.Length - 1)
            curCompareBmp.UnlockBits(map2) '释放内存
            mainBmp.UnlockBits(map)
            curCompareBmp.Dispose()
            mainBmp.Dispose()
            ' With 32bpp data the stride equals Width*4, so w is 4.
            w = CInt(map2.Stride / map2.Width)    '每像素字节数
            Dim SamejilIndex As Integer = 0 '相同像素的个数
            Dim leftBit, rightBit, topBit, bottomBit As Integer '保存颜色
            ' The bound of Length-w still reaches the last pixel's start, Stride*Height-4. The
            ' alpha byte at i+3 is never read.
            For i = 0 To tempValue.Length - w Step w
                leftBit = tempValue(i) : rightBit = curRgb(i)
                topBit = tempValue(i + 1) : bottomBit = curRgb(i + 1)
                Dim hh As Integer = tempValue(i + 2)
                Dim rr As Integer = curRgb(i + 2)
                '分量相减并取正
                Dim Value As Integer = Math.Abs(leftBit - rightBit)
                topBit = Math.Abs(topBit - bottomBit)
                hh = Math.Abs(hh - rr)
                ' Any channel over the tolerance jumps past the counter, so this pixel is not
                ' counted as matching.
                If Value > 容差0_200 Then   '先判断蓝
                    GoTo 标记跳出循环 '跳过这个像素
                End If
                If topBit > 容差0_200 Then
                    GoTo 标记跳出循环
                End If
                If hh > 容差0_200 Then
                    GoTo 标记跳出循环
                End If
                ' The result is matching pixels divided by Width*Height; for example, 75 of a
                ' 10x10 image gives 0.75.
                SamejilIndex += 1
标记跳出循环:
            Next
            对比相似度 = SamejilIndex / (mainSize.Width * mainSize.Height)
        Catch ex As Exception
            ' Any failure, including Nothing for either image, reports a similarity of 0.
            Return 0
        End Try
    End Function
#End Region

End Class
End Namespace
