' Builds gradient-filled bitmaps shaped as rectangles with two rounded corners, either at the
' bottom or at the top. Each function creates a bitmap of the given size, traces the outline as
' one GraphicsPath, fills it with a top-to-bottom gradient and then strokes it with the border
' pen. The radius argument is the side of each corner's arc box, so the visible curve radius is
' half of it.
Imports System.Drawing.Drawing2D

Namespace ZENRILIN
Partial Friend Class CT图形图像

#Region "圆角矩形图片文件生成函数"


    '左上角为不圆角 (生成winform样式的图片文件)
    Private Shared Function CreateRoundedGradientBitmap4(ByVal size As Size, ByVal radius As Integer,
                                                ByVal firstColor As Color, ByVal secondColor As Color,
                                                ByVal DrawingLineColor As Color, Optional ByVal linePen As Integer = 1) As Bitmap
        ' Any exception, such as a zero or negative size rejected by the Bitmap constructor, goes
        ' to the Catch, which returns a 1×1 bitmap.
        Try
            Dim backBitmap As New Bitmap(size.Width, size.Height)
            '获得Graphics
            Using g As Graphics = Graphics.FromImage(backBitmap)

                g.SetClip(New Region(New Rectangle(0, 0, size.Width, size.Height)), CombineMode.Replace)

                g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

                Using path As New Drawing2D.GraphicsPath()

                    path.AddLine(New Point(0, 0), New Point(size.Width, 0))

                    path.AddLine(New Point(size.Width - 1, 0), New Point(size.Width - 1, size.Height - radius \ 2))
                    ' With a 100×40 size and radius 10, the right edge runs from (99,0) to
                    ' (99,35), and the arc box (89,29,10,10) sweeps from (99,34) to (94,39); the
                    ' path joins each new segment to the previous end point.
                    path.AddArc(New Rectangle(size.Width - radius - 1, size.Height - radius - 1, radius, radius), 0, 90)

                    path.AddLine(New Point(size.Width - radius - radius \ 2 - 1, size.Height - 1), New Point(radius \ 2, size.Height - 1))
                    path.AddArc(New Rectangle(0, size.Height - radius - 1, radius, radius), 90, 90)

                    ' The left edge ends at (0,0), which leaves the top-left corner square; fill
                    ' and draw treat the figure as closed.
                    path.AddLine(New Point(0, size.Height - radius \ 2 - 1), New Point(0, 0))

                    Using brush As LinearGradientBrush =
                        New LinearGradientBrush(New Point(0, 0), New Point(0, size.Height), firstColor, secondColor)
                        g.FillPath(brush, path)
                    End Using
                    Using pen As New Pen(DrawingLineColor)
                        pen.Width = linePen
                        ' Inset alignment keeps the stroke inside the outline, so a wider pen is
                        ' not cut off at the bitmap edges.
                        pen.Alignment = PenAlignment.Inset
                        g.DrawPath(pen, path)
                    End Using
                End Using
            End Using
            Return backBitmap
        Catch
            Return New Bitmap(1, 1)
        End Try
    End Function


    '左上角为圆角 (生成webform样式的矩形图片文件)
    Private Shared Function CreateRoundedGradientBitmapAlternate(ByVal size As Size, ByVal radius As Integer,
                                                ByVal firstColor As Color, ByVal secondColor As Color,
                                                ByVal DrawingLineColor As Color, Optional ByVal linePen As Integer = 1) As Bitmap
        Try
            Dim backBitmap As New Bitmap(size.Width, size.Height)
            '获得Graphics
            Using g As Graphics = Graphics.FromImage(backBitmap)

                g.SetClip(New Region(New Rectangle(0, 0, size.Width, size.Height)), CombineMode.Replace)

                g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

                Using path As New Drawing2D.GraphicsPath()

                    ' 左上角
                    path.AddArc(New Rectangle(0, 0, radius, radius), 180, 90)
                    ' The top-left arc box (0,0,radius,radius), swept from 180° through 90°, ends
                    ' at (radius\2, 0), where this top edge starts.
                    path.AddLine(New Point(radius \ 2, 0), New Point(size.Width - radius \ 2, 0))

                    ' 右上角
                    path.AddArc(New Rectangle(size.Width - radius - 1, 0, radius, radius), -90, 90)
                    ' The right side drops straight to the bottom-right pixel, so only the two top
                    ' corners are rounded.
                    path.AddLine(New Point(size.Width - 1, radius \ 2), New Point(size.Width - 1, size.Height - 1))

                    path.AddLine(New Point(size.Width - 1, size.Height - 1), New Point(0, size.Height - 1))

                    path.AddLine(New Point(0, size.Height - 1), New Point(0, radius \ 2))

                    Using brush As LinearGradientBrush =
                        New LinearGradientBrush(New Point(0, 0), New Point(0, size.Height), firstColor, secondColor)
                        g.FillPath(brush, path)
                    End Using

                    Using pen As New Pen(DrawingLineColor)
                        pen.Width = linePen
                        pen.Alignment = PenAlignment.Inset
                        g.DrawPath(pen, path)
                    End Using
                End Using
            End Using

            Return backBitmap
        Catch
            ' This is the same fallback as in the bottom-rounded version: any failure gives a 1×1
            ' bitmap.
            Return New Bitmap(1, 1)
        End Try
    End Function

#End Region
End Class
End Namespace
