' Builds a background bitmap the size of the control from the image in _hitTestCache, using
' Padding as the border widths of a nine-slice layout. Corners are copied at their source size,
' the top and bottom edges stretch only horizontally, the side edges stretch only vertically, and
' the centre stretches both ways. The finished bitmap may then be rescaled by _lineHeightScale and
' passed through 神扩展.神扩展.灰度 when the control is disabled.
Imports System.Drawing.Drawing2D

Namespace ZENRILIN
Partial Class CALNONOR
    Inherits UserControl

    ''' <summary>
    ''' 按九宫格方式将图片拉伸为控件大小的背景
    ''' </summary>
    Private Function RenderTiles() As Bitmap
        ' Any exception during drawing or scaling makes the method return Nothing, so callers must
        ' handle a Nothing result as well as a bitmap.
        Try
            ' With no source image, a 1x1 bitmap is returned so callers still receive a drawable
            ' image.
            If _hitTestCache Is Nothing Then
                Return New Bitmap(1, 1)
            End If
            ' The target bitmap takes the current Width and Height, so the result must be rebuilt
            ' after a resize.
            Dim 底图 As New Bitmap(Me.Width, Me.Height)
            Using G As Graphics = Graphics.FromImage(底图)
                G.Clip = New Region(New Rectangle(0, 0, Me.Width, Me.Height))
                G.SmoothingMode = SmoothingMode.HighQuality
                ' Top-left corner: the source and destination rectangles are identical, so these
                ' pixels are copied without scaling.
                G.DrawImage(_hitTestCache,
                            New Rectangle(0, 0, Me.Padding.Left, Me.Padding.Top),
                            New Rectangle(0, 0, Me.Padding.Left, Me.Padding.Top),
                            GraphicsUnit.Pixel)
                ' Top edge: the source middle strip is stretched to the control width. For
                ' example, with a 50-pixel-wide image, a 200-pixel control and padding of 10, 30
                ' source pixels fill 200-10-10-1 = 179 pixels.
                G.DrawImage(_hitTestCache,
                            New Rectangle(Me.Padding.Left, 0, Me.Width - Me.Padding.Left - Me.Padding.Right - 1, Me.Padding.Top),
                            New Rectangle(Me.Padding.Left, 0, _hitTestCache.Width - Me.Padding.Left - Me.Padding.Right, Me.Padding.Top),
                            GraphicsUnit.Pixel)
                ' Right-hand pieces start at Width-Right-1, which is 189 in the example above,
                ' directly after the 179-pixel middle strip.
                G.DrawImage(_hitTestCache,
                            New Rectangle(Me.Width - Me.Padding.Right - 1, 0, Me.Padding.Right, Me.Padding.Top),
                            New Rectangle(_hitTestCache.Width - Me.Padding.Right, 0, Me.Padding.Right, Me.Padding.Top),
                            GraphicsUnit.Pixel)
                G.DrawImage(_hitTestCache,
                            New Rectangle(0, Me.Padding.Top, Me.Padding.Left, Me.Height - Me.Padding.Top - Me.Padding.Bottom - 1),
                            New Rectangle(0, Me.Padding.Top, Me.Padding.Left, _hitTestCache.Height - Me.Padding.Top - Me.Padding.Bottom),
                            GraphicsUnit.Pixel)
                ' Centre: both dimensions stretch, filling whatever area the four borders leave.
                G.DrawImage(_hitTestCache,
                            New Rectangle(Me.Padding.Left, Me.Padding.Top, Me.Width - Me.Padding.Left - Me.Padding.Right - 1, Me.Height - Me.Padding.Top - Me.Padding.Bottom - 1),
                            New Rectangle(Me.Padding.Left, Me.Padding.Top, _hitTestCache.Width - Me.Padding.Left - Me.Padding.Right, _hitTestCache.Height - Me.Padding.Top - Me.Padding.Bottom),
                            GraphicsUnit.Pixel)
                G.DrawImage(_hitTestCache,
                            New Rectangle(Me.Width - Me.Padding.Right - 1, Me.Padding.Top, Me.Padding.Right, Me.Height - Me.Padding.Top - Me.Padding.Bottom - 1),
                            New Rectangle(_hitTestCache.Width - Me.Padding.Right, Me.Padding.Top, Me.Padding.Right, _hitTestCache.Height - Me.Padding.Top - Me.Padding.Bottom),
                            GraphicsUnit.Pixel)
                G.DrawImage(_hitTestCache,
                            New Rectangle(0, Me.Height - Me.Padding.Bottom - 1, Me.Padding.Left, Me.Padding.Bottom),
                            New Rectangle(0, _hitTestCache.Height - Me.Padding.Bottom, Me.Padding.Left, Me.Padding.Bottom),
                            GraphicsUnit.Pixel)
                G.DrawImage(_hitTestCache,
                            New Rectangle(Me.Padding.Left, Me.Height - Me.Padding.Bottom - 1, Me.Width - Me.Padding.Left - Me.Padding.Right - 1, Me.Padding.Bottom),
                            New Rectangle(Me.Padding.Left, _hitTestCache.Height - Me.Padding.Bottom, _hitTestCache.Width - Me.Padding.Left - Me.Padding.Right, Me.Padding.Bottom),
                            GraphicsUnit.Pixel)
                G.DrawImage(_hitTestCache,
                            New Rectangle(Me.Width - Me.Padding.Right - 1, Me.Height - Me.Padding.Bottom - 1, Me.Padding.Right, Me.Padding.Bottom),
                            New Rectangle(_hitTestCache.Width - Me.Padding.Right, _hitTestCache.Height - Me.Padding.Bottom, Me.Padding.Right, Me.Padding.Bottom),
                            GraphicsUnit.Pixel)
            End Using
            ' The Bitmap(image, width, height) constructor resamples the whole result, so a scale
            ' of 1.5 turns 200x100 into 300x150.
            If _lineHeightScale <> 1.0F Then
                底图 = New Bitmap(底图, CInt(底图.Width * _lineHeightScale), CInt(底图.Height * _lineHeightScale))
            End If
            ' Grayscale is applied last, so it covers the scaled image.
            If Not Me.Enabled Then
                底图 = 神扩展.神扩展.灰度(底图)
            End If
            Return 底图
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class
End Namespace
