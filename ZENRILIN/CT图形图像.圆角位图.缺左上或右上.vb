' Builds gradient-filled, bordered bitmaps shaped as rounded rectangles with one top corner left
' square: the first function keeps the top-left corner sharp, the second keeps the top-right
' corner sharp. Both trace a single GraphicsPath clockwise along the bitmap's edge, fill it with a
' top-to-bottom linear gradient, then stroke it with the border pen. Each call returns a new
' Bitmap that the caller must dispose, or a 1×1 bitmap if any step throws.
Namespace ZENRILIN
    Partial Friend Class CT图形图像
        Private Shared Function CreateGradientBitmapWithBorder(H As Size, CornerRadius As Integer, GradientStartColor As Color, GradientEndColor As Color, BorderColor As Color, Optional BorderWidth As Integer = 1) As Bitmap
            Try
                '圆角图片
                Dim target As New Bitmap(H.Width, H.Height)
                Dim g As Graphics = Graphics.FromImage(target)

                Using g
                    g.Clip = New Region(New Rectangle(0, 0, H.Width, H.Height))
                    g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

                    Using path As New Drawing2D.GraphicsPath()
                        ' Starts at the square top-left corner. GraphicsPath joins each added
                        ' segment to the previous end point with a straight line, so small gaps
                        ' between lines and arcs are bridged along the edge. For example, with
                        ' width 100 and radius 10 the top line ends at x=95 and the arc starts at
                        ' x=94.
                        path.AddLine(New Point(0, 0), New Point(H.Width - CornerRadius \ 2, 0))

                        ' The arc box is CornerRadius wide, so CornerRadius acts as the corner's
                        ' diameter; the -1 puts the right edge on the last pixel column, W-1.
                        path.AddArc(New Rectangle(H.Width - CornerRadius - 1, 0, CornerRadius, CornerRadius), -90, 90)
                        '右边线
                        path.AddLine(New Point(H.Width - 1, CornerRadius \ 2), New Point(H.Width - 1, H.Height - CornerRadius \ 2))

                        path.AddArc(New Rectangle(H.Width - CornerRadius - 1, H.Height - CornerRadius - 1, CornerRadius, CornerRadius), 0, 90)
                        '下边线
                        path.AddLine(New Point(H.Width - CornerRadius - CornerRadius \ 2 - 1, H.Height - 1), New Point(CornerRadius \ 2, H.Height - 1))

                        path.AddArc(New Rectangle(0, H.Height - CornerRadius - 1, CornerRadius, CornerRadius), 90, 90)
                        '左边线
                        path.AddLine(New Point(0, H.Height - CornerRadius \ 2 - 1), New Point(0, 0))

                        ' The gradient runs vertically from the start color at the top row to the
                        ' end color at the bottom edge, and is the same for every column.
                        Using brush As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(
                        New Point(0, 0),
                        New Point(0, H.Height),
                        GradientStartColor,
                        GradientEndColor)
                            g.FillPath(brush, path)
                        End Using

                        Using border As New Pen(BorderColor)
                            border.Width = BorderWidth
                            ' Inset places the stroke on the inner side of the outline, so wider
                            ' borders are not cut off at the bitmap edge.
                            border.Alignment = Drawing2D.PenAlignment.Inset
                            g.DrawPath(border, path)
                        End Using
                    End Using
                End Using
                Return target
            Catch ex As Exception
                ' Any failure yields a 1×1 bitmap instead of an exception.
                Return New Bitmap(1, 1)
            End Try
        End Function

        Private Shared Function CreateRoundedGradientBitmap(H As Size, CornerRadius As Integer, GradientStartColor As Color, GradientEndColor As Color, BorderColor As Color, Optional BorderWidth As Integer = 1) As Bitmap
            Try
                Dim target As New Bitmap(H.Width, H.Height)
                Dim g As Graphics = Graphics.FromImage(target)
                Using g
                    g.Clip = New Region(New Rectangle(0, 0, H.Width, H.Height))
                    g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

                    Using path As New Drawing2D.GraphicsPath()
                        ' Here the top-left corner is rounded: the arc starts at angle 180 on the
                        ' left side and sweeps up to the top.
                        path.AddArc(New Rectangle(0, 0, CornerRadius, CornerRadius), 180, 90)
                        ' The top line runs to the last column, so the top-right corner stays
                        ' square.
                        path.AddLine(New Point(CornerRadius \ 2, 0), New Point(H.Width - 1, 0))

                        '右边线
                        path.AddLine(New Point(H.Width - 1, 0), New Point(H.Width - 1, H.Height - CornerRadius \ 2))

                        path.AddArc(New Rectangle(H.Width - CornerRadius - 1, H.Height - CornerRadius - 1, CornerRadius, CornerRadius), 0, 90)
                        '下边线
                        path.AddLine(New Point(H.Width - CornerRadius - CornerRadius \ 2 - 1, H.Height - 1), New Point(CornerRadius \ 2, H.Height - 1))

                        path.AddArc(New Rectangle(0, H.Height - CornerRadius - 1, CornerRadius, CornerRadius), 90, 90)
                        '左边线
                        path.AddLine(New Point(0, H.Height - CornerRadius \ 2 - 1), New Point(0, CornerRadius \ 2))

                        Using brush As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(
                        New Point(0, 0),
                        New Point(0, H.Height),
                        GradientStartColor,
                        GradientEndColor)
                            g.FillPath(brush, path)
                        End Using

                        Using border As New Pen(BorderColor)
                            border.Width = BorderWidth
                            border.Alignment = Drawing2D.PenAlignment.Inset
                            g.DrawPath(border, path)
                        End Using
                    End Using
                End Using
                Return target
            Catch ex As Exception
                Return New Bitmap(1, 1)
            End Try
        End Function

    End Class
End Namespace
