' Extension helpers that draw bitmaps onto a GDI+ Graphics, fill or clear it, load bitmaps from
' bytes or files, build fonts, negate booleans and test whether a number lies between two bounds.
' Both drawing methods follow one path. They clone the source into a 32bpp ARGB copy and clamp
' opacity to at most 1. The copy goes to SetOpacity when opacity is below 1 and to
' CT图形图像.ToGrayscale when grayscale is asked for, is drawn, then disposed. Working on the copy
' leaves the caller's bitmap unchanged. The four 位于两者之间 overloads share one body for different
' numeric types.
Imports System.IO
Imports System.Runtime.CompilerServices
Namespace ZENRILIN.神扩展
    Partial Public Module 神扩展
        ''' <summary>
        ''' 在GDI+画布上绘制图像到目标区域.具体使用按F1
        ''' </summary>
        ''' <param name="画布">一张GDI+画布.画布不要超过值类型限制的最大值</param>
        ''' <param name="要绘制的图像">一张Bitmap图片,要绘制的图片</param>
        ''' <param name="左上角X">要绘制的图片的在画布上的显示位置的X轴左上角坐标</param>
        ''' <param name="左上角Y">要绘制的图片的在画布上的显示位置的Y轴左上角坐标</param>
        ''' <param name="绘制的宽度">要绘制的图片在画布上的显示宽度.填0为原图宽度</param>
        ''' <param name="绘制的高度">要绘制的图片在画布上的显示高度.填0为原图高度</param>
        ''' <param name="选取原图左上角X">要选取的图片的区域X轴左上角坐标(选取的越过原图大小的话可能会造成变形)</param>
        ''' <param name="选取原图左上角Y">要选取的图片的区域Y轴左上角坐标(选取的越过原图大小的话可能会造成变形)</param>
        ''' <param name="选取宽度">要选取的原图区域的宽度.填0为选取原图宽度,填负数会反向选取(选取的越过原图大小的话可能会造成变形)</param>
        ''' <param name="选取高度">要选取的原图区域的高度.填0为选取原图高度,填负数会反向选取(选取的越过原图大小的话可能会造成变形)</param>
        ''' <param name="透明度"> 要绘制的图片的透明度0-1之间(包含1),小于等于0不绘制</param>
        ''' <param name="灰度效果">是否绘制为灰度效果</param>
        <Extension>
        Public Sub 绘制图像到目标区域(画布 As Graphics, 要绘制的图像 As Bitmap,
                           左上角X As Int32, 左上角Y As Int32,
                           Optional 绘制的宽度 As Int32 = 0, Optional 绘制的高度 As Int32 = 0,
                           Optional 选取原图左上角X As Int32 = 0, Optional 选取原图左上角Y As Int32 = 0,
                           Optional 选取宽度 As Int32 = 0, Optional 选取高度 As Int32 = 0,
                           Optional 透明度 As Single = 1.0F, Optional 灰度效果 As Boolean = False)
            ' Draws a chosen part of the source into a target rectangle at (左上角X, 左上角Y). Any
            ' exception is caught and its message handed to D调试输出, so nothing propagates to the
            ' caller.
            Try
                ' Zero or negative opacity returns before any clone is made, so nothing is drawn
                ' and no bitmap is allocated.
                If 透明度 <= 0 Then Exit Sub
                Dim 原图 As Bitmap
                Dim 透明 As Single = 透明度
                ' 开始点 is the destination corner, while 目标开始点X and 目标开始点Y below hold the corner of
                ' the source region.
                Dim 开始点 As Point = New Point(左上角X, 左上角Y)
                Dim 原宽 As Int32
                Dim 原高 As Int32
                Dim 目标宽 As Int32
                Dim 目标高 As Int32
                Dim 目标开始点X As Int32 = 选取原图左上角X
                Dim 目标开始点Y As Int32 = 选取原图左上角Y
                ' 原宽 and 原高 are the destination size, not the source's. Zero means use the source
                ' width or height, so with a 200x100 image, 绘制的宽度 = 50 and 绘制的高度 = 0, the target
                ' is 50x100 and the picture is squeezed horizontally.
                If 绘制的宽度 = 0 Then
                    原宽 = 要绘制的图像.Width
                Else
                    原宽 = 绘制的宽度
                End If
                If 绘制的高度 = 0 Then
                    原高 = 要绘制的图像.Height
                Else
                    原高 = 绘制的高度
                End If

                ' 目标宽 and 目标高 are the size of the source region and follow the same zero rule. A
                ' nonzero value, negative included, is passed to DrawImage unchanged.
                If 选取宽度 = 0 Then
                    目标宽 = 要绘制的图像.Width
                Else
                    目标宽 = 选取宽度
                End If

                If 选取高度 = 0 Then
                    目标高 = 要绘制的图像.Height
                Else
                    目标高 = 选取高度
                End If

                原图 = 要绘制的图像.Clone(New Rectangle(0, 0, 要绘制的图像.Width, 要绘制的图像.Height), Imaging.PixelFormat.Format32bppArgb)

                ' The clone made just above is a separate 32bpp ARGB bitmap, so the opacity and
                ' grayscale changes below never touch 要绘制的图像. Values above 1 are clamped, e.g. 1.5
                ' becomes 1.
                If 透明 > 1 Then
                    透明 = 1
                End If
                ' Exactly 1 skips SetOpacity, so a full-opacity draw keeps the copied alpha as it
                ' is; 0.4 is applied to the clone as 0.4.
                If 透明 <> 1 Then
                    SetOpacity(原图, 透明)
                End If
#Disable Warning BC40005
                ' Grayscale runs after opacity, on the same clone.
                If 灰度效果 Then
                    CT图形图像.ToGrayscale(原图)
                End If
#Enable Warning BC40005

                画布.DrawImage(原图, New Rectangle(开始点.X, 开始点.Y, 原宽, 原高), New Rectangle(目标开始点X, 目标开始点Y, 目标宽, 目标高), GraphicsUnit.Pixel)
                原图.Dispose()
            Catch ex As Exception
                ex.Message.D调试输出()

            End Try
        End Sub

        ''' <summary>
        ''' 在GDI+画布上绘制图像.具体使用按F1
        ''' </summary>
        ''' <param name="画布">一张GDI+画布.画布不要超过值类型限制的最大值</param>
        ''' <param name="要绘制的图像">一张Bitmap图片,要绘制的图片</param>
        ''' <param name="拉伸至画布大小">是否把图像拉伸至整个画布,一张图片占满画布</param>
        ''' <param name="透明度"> 要绘制的图片的透明度0-1之间(包含1),小于等于0不绘制</param>
        ''' <param name="灰度效果">是否绘制为灰度效果</param>
        <Extension>
        Public Sub 绘制图像(画布 As Graphics, 要绘制的图像 As Bitmap, 拉伸至画布大小 As Boolean, Optional ByVal 透明度 As Single = 1.0F, Optional 灰度效果 As Boolean = False)
            ' Draws the whole source at the canvas origin, either at its own size or stretched
            ' over the visible clip area. Any exception is caught and dropped with no output.
            Try
                If 透明度 <= 0 Then Exit Sub
                Dim 画布尺寸 As RectangleF
                Dim 宽度 As Int32
                Dim 高度 As Int32
                Dim 原图 As Bitmap
                Dim 透明 As Single = 透明度

                ' A Nothing image returns here without drawing. The opacity check above runs
                ' first, so opacity 0 returns even earlier.
                If 要绘制的图像 Is Nothing Then Return

                原图 = 要绘制的图像.Clone(New Rectangle(0, 0, 要绘制的图像.Width, 要绘制的图像.Height), Imaging.PixelFormat.Format32bppArgb)

                ' Same clamp as in 绘制图像到目标区域: values above 1 become 1, and only values below 1
                ' reach SetOpacity.
                If 透明 > 1 Then 透明 = 1
                If 透明 <> 1 Then SetOpacity(原图, 透明)
#Disable Warning BC40005
                If 灰度效果 Then CT图形图像.ToGrayscale(原图)
#Enable Warning BC40005
                ' Stretching uses the VisibleClipBounds size rounded by CInt, which rounds halves
                ' to even, so a 640.5 wide clip gives 640 and 641.5 gives 642. The source
                ' rectangle always covers the full image, so the whole picture is scaled rather
                ' than cropped.
                If 拉伸至画布大小 Then
                    画布尺寸 = 画布.VisibleClipBounds
                    宽度 = CInt(画布尺寸.Width)
                    高度 = CInt(画布尺寸.Height)
                Else
                    宽度 = 原图.Width
                    高度 = 原图.Height
                End If
                画布.DrawImage(原图, New Rectangle(0, 0, 宽度, 高度), New Rectangle(0, 0, 要绘制的图像.Width, 要绘制的图像.Height), GraphicsUnit.Pixel)
                原图.Dispose()
            Catch ex As Exception
            End Try


        End Sub
        ''' <summary>
        ''' 用指定颜色清除画布
        ''' </summary>
        <Extension>
        Public Sub 清除画面并填充颜色(画布 As Graphics, 填充颜色 As Drawing.Color)
            画布.Clear(填充颜色)
        End Sub
        ''' <summary>
        ''' 用指定颜色填充画布
        ''' </summary>
        <Extension>
        Public Sub 填充颜色(画布 As Graphics, 填充颜色 As Drawing.Color)
            ' FillRectangle over VisibleClipBounds paints only the visible area and blends a
            ' translucent color over what is already there. Clear in 清除画面并填充颜色 replaces the pixels
            ' instead. The brush is created and disposed here, while the Brush overload leaves its
            ' brush to the caller.
            Using 画刷 As New System.Drawing.SolidBrush(填充颜色)
                画布.FillRectangle(画刷, 画布.VisibleClipBounds())
            End Using
        End Sub
        ''' <summary>
        ''' 用指定颜色填充画布
        ''' </summary>
        <Extension>
        Public Sub 填充颜色(画布 As Graphics, 填充画刷 As Drawing.Brush)
            画布.FillRectangle(填充画刷, 画布.VisibleClipBounds())
        End Sub
        ''' <summary>
        ''' 通过Byte()创建图像对象
        ''' </summary>
        ''' <returns>返回一个Bitmap型的图像对象,不能从加密资源提取</returns>
        <Extension>
        Public Function 从Byte数组创建图像(Bytes As Byte()) As Bitmap
            ' The stream is left open because a Bitmap built from a stream needs that stream for
            ' as long as the bitmap lives.
            Dim ms As New MemoryStream(Bytes)
            Return New Bitmap(ms)
        End Function
        ''' <summary>
        ''' 通过文件路径创建图片,不支持矢量文件
        ''' </summary>
        ''' <param name="文件路径"></param>
        ''' <returns>返回Bitmap型图像对象,文件不存在时返回Nothing</returns>
        <Extension>
        Public Function 从文件创建图像(文件路径 As String) As Bitmap
            Dim 图像 As Bitmap
            ' Returns Nothing when 文件是否存在 is False, so callers must check the result before use.
            If 文件路径.文件是否存在 Then
                ' Reading every byte first means the Bitmap depends on an in-memory stream rather
                ' than on the file, so the file is not kept open by the bitmap.
                Dim 文件 As Byte() = File.ReadAllBytes(文件路径)
                Dim ms As New MemoryStream(文件)
                图像 = New Bitmap(ms)
            Else
                图像 = Nothing
            End If
            Return 图像
        End Function

        ''' <summary>Font类，表示特定的文本格式</summary>
        ''' <param name="字体名称">利用字体名称来初始化 Font 类的新实例. 字体名称参数可能值为 Arial, Times New Roman, Microsoft Sans Serif</param>
        ''' <param name="字体大小">字体的大小，以磅为单位</param>
        ''' <param name="字体样式"> Regular 一般普通 Italic 斜体 Bold 加粗 Underline 下划线 Strikeout 删除线</param>
        ''' <remarks>返回一个Font类对象</remarks>
        <Extension>
        Public Function 字体(字体名称 As String, 字体大小 As Int32, Optional 字体样式 As FontStyle = FontStyle.Regular) As Font
            ' The Int32 size widens to the Font's Single size in points, so only whole point sizes
            ' can be requested here.
            Return New Font(字体名称, 字体大小, 字体样式)
        End Function

        ''' <summary>
        ''' 将一个布尔值转为相反值
        ''' </summary>
        ''' <param name="B"></param>
        ''' <returns>将布尔值翻转后的值</returns>
        <Extension>
        Public Function 取反(B As Boolean) As Boolean
            Return Not B
        End Function
        ''' <summary>
        ''' 判断一个值是否在另外两个值之间.两个边界值的先后顺序不限
        ''' </summary>
        ''' <param name="N">要判断值</param>
        ''' <param name="第1个数">第一个边界值</param>
        ''' <param name="第2个数">第二个边界值</param>
        ''' <param name="含数1数2">是否包含两个边界值</param>
        ''' <returns>返回布尔值，True表示要判断的值在另外两个值之间</returns>
        <Extension>
        Public Function 位于两者之间(N As UInt16, 第1个数 As UInt16, 第2个数 As UInt16, _
                                Optional 含数1数2 As Boolean = True) As Boolean
            ' 取反 holds the result here. 数 is always True, so the test below only checks whether
            ' 含数1数2 is set.
            Dim 取反 As Boolean
            Dim 数 As Boolean = True
            If 含数1数2 = 数 Then
                ' Both bound orders are tried. N = 5 with bounds 8 and 3 fails the first test but
                ' passes the second and returns True. Equal bounds 4 and 4 give True only for N =
                ' 4.
                If N >= 第1个数 AndAlso N <= 第2个数 Then
                    取反 = True
                ElseIf N >= 第2个数 AndAlso N <= 第1个数 Then
                    取反 = True
                Else
                    取反 = False
                End If
            Else
                ' Exclusive form: N equal to either bound gives False, e.g. N = 3 with bounds 3
                ' and 8. Equal bounds never contain any N.
                If N > 第1个数 AndAlso N < 第2个数 Then
                    取反 = True
                ElseIf N > 第2个数 AndAlso N < 第1个数 Then
                    取反 = True
                Else
                    取反 = False
                End If
            End If
            Return 取反
        End Function
        ''' <summary>
        ''' 判断一个值是否在另外两个值之间.两个边界值的先后顺序不限
        ''' </summary>
        ''' <param name="N">要判断值</param>
        ''' <param name="第1个数">第一个边界值</param>
        ''' <param name="第2个数">第二个边界值</param>
        ''' <param name="含数1数2">是否包含两个边界值</param>
        ''' <returns>返回布尔值，True表示要判断的值在另外两个值之间</returns>
        <Extension>
        Public Function 位于两者之间(N As UInt32, 第1个数 As UInt32, 第2个数 As UInt32, _
                                Optional 含数1数2 As Boolean = True) As Boolean
            ' Same logic as the UInt16 overload, applied to UInt32 values.
            Dim 取反 As Boolean
            Dim 数 As Boolean = True
            If 含数1数2 = 数 Then
                If N >= 第1个数 AndAlso N <= 第2个数 Then
                    取反 = True
                ElseIf N >= 第2个数 AndAlso N <= 第1个数 Then
                    取反 = True
                Else
                    取反 = False
                End If
            Else
                If N > 第1个数 AndAlso N < 第2个数 Then
                    取反 = True
                ElseIf N > 第2个数 AndAlso N < 第1个数 Then
                    取反 = True
                Else
                    取反 = False
                End If
            End If
            Return 取反
        End Function
        ''' <summary>
        ''' 判断一个值是否在另外两个值之间.两个边界值的先后顺序不限
        ''' </summary>
        ''' <param name="N">要判断值</param>
        ''' <param name="第1个数">第一个边界值</param>
        ''' <param name="第2个数">第二个边界值</param>
        ''' <param name="含数1数2">是否包含两个边界值</param>
        ''' <returns>返回布尔值，True表示要判断的值在另外两个值之间</returns>
        <Extension>
        Public Function 位于两者之间(N As Byte, 第1个数 As Byte, 第2个数 As Byte, _
                                Optional 含数1数2 As Boolean = True) As Boolean
            ' Same logic as the UInt16 overload, applied to Byte values.
            Dim 取反 As Boolean
            Dim 数 As Boolean = True
            If 含数1数2 = 数 Then
                If N >= 第1个数 AndAlso N <= 第2个数 Then
                    取反 = True
                ElseIf N >= 第2个数 AndAlso N <= 第1个数 Then
                    取反 = True
                Else
                    取反 = False
                End If
            Else
                If N > 第1个数 AndAlso N < 第2个数 Then
                    取反 = True
                ElseIf N > 第2个数 AndAlso N < 第1个数 Then
                    取反 = True
                Else
                    取反 = False
                End If
            End If
            Return 取反
        End Function
        ''' <summary>
        ''' 判断一个值是否在另外两个值之间.两个边界值的先后顺序不限
        ''' </summary>
        ''' <param name="N">要判断值</param>
        ''' <param name="第1个数">第一个边界值</param>
        ''' <param name="第2个数">第二个边界值</param>
        ''' <param name="含数1数2">是否包含两个边界值</param>
        ''' <returns>返回布尔值，True表示要判断的值在另外两个值之间</returns>
        <Extension>
        Public Function 位于两者之间(N As Single, 第1个数 As Single, 第2个数 As Single, _
                                Optional 含数1数2 As Boolean = True) As Boolean
            ' Same logic for Single. Any comparison with NaN is False, so a NaN in N or in either
            ' bound makes the result False in both modes.
            Dim 取反 As Boolean
            Dim 数 As Boolean = True
            If 含数1数2 = 数 Then
                If N >= 第1个数 AndAlso N <= 第2个数 Then
                    取反 = True
                ElseIf N >= 第2个数 AndAlso N <= 第1个数 Then
                    取反 = True
                Else
                    取反 = False
                End If
            Else
                If N > 第1个数 AndAlso N < 第2个数 Then
                    取反 = True
                ElseIf N > 第2个数 AndAlso N < 第1个数 Then
                    取反 = True
                Else
                    取反 = False
                End If
            End If
            Return 取反
        End Function

    End Module
End Namespace
