' Builds a control-sized background bitmap by nine-slice drawing _hitTestCache: the four corners
' are copied at source size, while edges and centre are stretched to fill the rest, all shifted
' inward by Padding. The finished image then goes through 图像透明度 when _lineHeightScale differs from
' 1.0, and through 灰度 when the control is disabled. With no source image it returns a 1x1 bitmap,
' and on any exception it returns Nothing.
Imports System.Drawing.Drawing2D
Imports ZENRILIN.Extension

Namespace ZENRILIN
Partial Friend Class CALNONOR
    Inherits UserControl

    ''' <summary>
    ''' Every slice takes its source offsets from CropMargin and its destination from the control's
    ''' Width, Height and Padding, so the three values must agree for the pieces to meet.
    ''' </summary>
    Private Function RenderTagBitmap() As Bitmap
        Try
            ' A 1x1 bitmap is returned so that the no-image case still yields a usable Bitmap
            ' instead of Nothing.
            If _hitTestCache Is Nothing Then '如果没有图片
                Return New Bitmap(1, 1)
            End If
            ' A zero Width or Height makes the Bitmap constructor throw, which the Catch turns
            ' into Nothing.
            Dim img As New Bitmap(Me.Width, Me.Height)
            Using g As Graphics = Graphics.FromImage(img)
                ' Pieces whose computed rectangles run past the bitmap bounds are cut off here.
                g.Clip = New Region(New Drawing.Rectangle(0, 0, Me.Width, Me.Height))
                g.SmoothingMode = SmoothingMode.HighQuality '设置画布的描绘质量

                '9格是这样的：
                '[][][]
                '[][][]
                '[][][]
                g.DrawImage(_hitTestCache, New Drawing.Rectangle(Me.Padding.Left, Me.Padding.Top, Me.CropMargin.Left, Me.CropMargin.Top), New Drawing.Rectangle(0, 0, Me.CropMargin.Left, Me.CropMargin.Top), GraphicsUnit.Pixel) '左上角

                ' Edges and centre stretch the source span between the CropMargin margins into the
                ' space left after margins, Padding and one pixel. Example: Width 100, margins 10,
                ' Padding 0 gives x 10 and width 79, so the right corner starts at 89 and ends at
                ' 99.
                g.DrawImage(_hitTestCache, New Drawing.Rectangle(Me.CropMargin.Left + Me.Padding.Left, Me.Padding.Top, Me.Width - Me.CropMargin.Left - Me.CropMargin.Right - 1 - Me.Padding.Left - Me.Padding.Right, Me.CropMargin.Top), New Drawing.Rectangle(Me.CropMargin.Left, 0, _hitTestCache.Width - Me.CropMargin.Left - Me.CropMargin.Right, Me.CropMargin.Top), GraphicsUnit.Pixel) '上边行

                ' The right column is placed relative to the right edge, so it keeps its source
                ' width and moves with the control's width instead of stretching.
                g.DrawImage(_hitTestCache, New Drawing.Rectangle(Me.Width - Me.CropMargin.Right - 1 - Me.Padding.Right, Me.Padding.Top, Me.CropMargin.Right, Me.CropMargin.Top), New Drawing.Rectangle(_hitTestCache.Width - Me.CropMargin.Right, 0, Me.CropMargin.Right, Me.CropMargin.Top), GraphicsUnit.Pixel) '右上角

                ' Vertical sizing mirrors the horizontal formula. Example: Height 50, top and
                ' bottom margins 8, Padding 2 on each side gives y 10 and height 29, so the bottom
                ' row starts at 39.
                g.DrawImage(_hitTestCache, New Drawing.Rectangle(Me.Padding.Left, Me.CropMargin.Top + Me.Padding.Top, Me.CropMargin.Left, Me.Height - Me.CropMargin.Top - Me.CropMargin.Bottom - 1 - Me.Padding.Top - Me.Padding.Bottom), New Drawing.Rectangle(0, Me.CropMargin.Top, Me.CropMargin.Left, _hitTestCache.Height - Me.CropMargin.Top - Me.CropMargin.Bottom), GraphicsUnit.Pixel) '左边行

                ' The centre takes the inner part of the source, between all four margins, and
                ' scales it on both axes at once.
                g.DrawImage(_hitTestCache, New Drawing.Rectangle(Me.CropMargin.Left + Me.Padding.Left, Me.CropMargin.Top + Me.Padding.Top, Me.Width - Me.CropMargin.Left - Me.CropMargin.Right - 1 - Me.Padding.Left - Me.Padding.Right, Me.Height - Me.CropMargin.Top - Me.CropMargin.Bottom - 1 - Me.Padding.Top - Me.Padding.Bottom), New Drawing.Rectangle(Me.CropMargin.Left, Me.CropMargin.Top, _hitTestCache.Width - Me.CropMargin.Left - Me.CropMargin.Right, _hitTestCache.Height - Me.CropMargin.Top - Me.CropMargin.Bottom), GraphicsUnit.Pixel) '中间

                g.DrawImage(_hitTestCache, New Drawing.Rectangle(Me.Width - Me.CropMargin.Right - 1 - Me.Padding.Right, Me.CropMargin.Top + Me.Padding.Top, Me.CropMargin.Right, Me.Height - Me.CropMargin.Top - Me.CropMargin.Bottom - 1 - Me.Padding.Top - Me.Padding.Bottom), New Drawing.Rectangle(_hitTestCache.Width - Me.CropMargin.Right, Me.CropMargin.Top, Me.CropMargin.Right, _hitTestCache.Height - Me.CropMargin.Top - Me.CropMargin.Bottom), GraphicsUnit.Pixel) '右边行

                ' The bottom row's y matches the start computed for the left column, so the two
                ' meet without a gap.
                g.DrawImage(_hitTestCache, New Drawing.Rectangle(Me.Padding.Left, Me.Height - Me.CropMargin.Bottom - 1 - Me.Padding.Bottom, Me.CropMargin.Left, Me.CropMargin.Bottom), New Drawing.Rectangle(0, _hitTestCache.Height - Me.CropMargin.Bottom, Me.CropMargin.Left, Me.CropMargin.Bottom), GraphicsUnit.Pixel) '左下角

                ' The Padding terms appear in a different order than in the top row, but their sum
                ' is the same, so both rows get equal widths.
                g.DrawImage(_hitTestCache, New Drawing.Rectangle(Me.CropMargin.Left + Me.Padding.Left, Me.Height - Me.CropMargin.Bottom - 1 - Me.Padding.Bottom, Me.Width - Me.CropMargin.Left - Me.CropMargin.Right - 1 - Me.Padding.Right - Me.Padding.Left, Me.CropMargin.Bottom), New Drawing.Rectangle(Me.CropMargin.Left, _hitTestCache.Height - Me.CropMargin.Bottom, _hitTestCache.Width - Me.CropMargin.Left - Me.CropMargin.Right, Me.CropMargin.Bottom), GraphicsUnit.Pixel) '下边行

                ' This corner is copied from the last CropMargin.Right columns and
                ' CropMargin.Bottom rows of the source.
                g.DrawImage(_hitTestCache, New Drawing.Rectangle(Me.Width - Me.CropMargin.Right - 1 - Me.Padding.Right, Me.Height - Me.CropMargin.Bottom - 1 - Me.Padding.Bottom, Me.CropMargin.Right, Me.CropMargin.Bottom), New Drawing.Rectangle(_hitTestCache.Width - Me.CropMargin.Right, _hitTestCache.Height - Me.CropMargin.Bottom, Me.CropMargin.Right, Me.CropMargin.Bottom), GraphicsUnit.Pixel) '右下角
            End Using
            ' Effects run only after Using has disposed the Graphics, so they act on the finished
            ' image. 图像透明度 is skipped when _lineHeightScale is exactly 1.0.
            If _lineHeightScale <> 1.0F Then
                ' The returned image replaces img, and the next step then works on this result.
                img = 神扩展.神扩展.图像透明度(img, _lineHeightScale)
            End If
            ' Grayscale comes last, on top of any 图像透明度 result.
            If Not Me.Enabled Then
                ' Because this runs last, a disabled control shows grayscale on top of any 图像透明度
                ' result.
                img = 神扩展.神扩展.灰度(img)
            End If
            Return img
        Catch ex As Exception
            ' Callers must handle Nothing here, unlike in the no-image case.
            Return Nothing
        End Try
    End Function
End Class
End Namespace
