' Draws gradient-filled, bordered badge bitmaps shaped like rounded rectangles with one square
' bottom corner: the first function squares the bottom-left corner and the second the
' bottom-right. Both work in the same order. They allocate a bitmap of the requested size and
' trace a closed outline of arcs and lines into a GraphicsPath. They fill it with a top-to-bottom
' linear gradient, then stroke it with an inset pen. Any exception yields a 1×1 bitmap instead,
' and the caller owns whichever bitmap is returned.
Imports System.Drawing.Imaging.BitmapData
Namespace ZENRILIN
    Partial Public Class 图形图像

        ''' <summary>
        ''' 创建气泡背景（左下直角）
        ''' </summary>
        ''' <param name="size">背景大小</param>
        ''' <param name="radius">背景圆角</param>
        ''' <param name="_gradientTopColor">渐变顶色</param>
        ''' <param name="_gradientBottomColor">渐变底色</param>
        ''' <param name="_borderColor">边框颜色</param>
        ''' <param name="borderWidth">边框宽度</param>
        ''' <returns></returns>
        Private Shared Function CreateRoundedBadge(
                                            ByVal size As Size,
                                            ByVal radius As Integer,
                                            ByVal _gradientTopColor As Color,
                                            ByVal _gradientBottomColor As Color,
                                            ByVal _borderColor As Color,
                                             Optional ByVal borderWidth As Integer = 1) As Bitmap

            ' Declared outside the Try so the Catch can dispose a bitmap created before a later
            ' step threw.
            Dim bitMap As Bitmap = Nothing
            Try
                ' A width or height of zero or less makes the Bitmap constructor throw, which
                ' lands in the Catch and yields the 1×1 fallback.
                bitMap = New Bitmap(size.Width, size.Height) ''底图
                Using Graphics As Graphics = Graphics.FromImage(bitMap)
                    ' The clip covers exactly the bitmap area, so nothing is drawn outside it.
                    Graphics.Clip = New Region(New Rectangle(0, 0, size.Width, size.Height))
                    ''设置高质量,低速度呈现平滑程度
                    Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
                    ' Each arc uses a radius-by-radius box, so radius acts as the corner's
                    ' diameter and arcs meet straight edges radius \ 2 from the corner.
                    ' GraphicsPath joins each added segment to the end of the previous one with a
                    ' straight line.
                    Using graphicsPath As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath()
                        '画3个弧线+4条边,组成一个闭合图形
                        graphicsPath.AddArc(New Rectangle(0, 0, radius, radius), 180, 90)
                        ' For size 100×40 and radius 20, the top edge runs from (10,0) to (90,0).
                        graphicsPath.AddLine(New Point(radius \ 2, 0), New Point(size.Width - radius \ 2, 0))
                        ' The right-hand boxes start at Width - radius - 1 so the arc reaches the
                        ' last pixel column, Width - 1; in the example the box is (79,0,20,20).
                        graphicsPath.AddArc(New Rectangle(size.Width - radius - 1, 0, radius, radius), -90, 90)
                        ' The right edge stops at Height - radius \ 2, giving (99,10) to (99,30)
                        ' in the example, where the bottom-right arc begins.
                        graphicsPath.AddLine(New Point(size.Width - 1, radius \ 2), New Point(size.Width - 1, size.Height - radius \ 2))
                        ' Sweeping from 0 to 90 degrees rounds the bottom-right corner, ending at
                        ' the bottom middle of its box.
                        graphicsPath.AddArc(New Rectangle(size.Width - radius - 1, size.Height - radius - 1, radius, radius), 0, 90)
                        ' The bottom edge starts at Width - radius - radius \ 2 - 1 (69 in the
                        ' example) and runs to x = 0, leaving the bottom-left corner a right
                        ' angle. The path bridges from the arc's end with a straight segment.
                        graphicsPath.AddLine(New Point(size.Width - radius - radius \ 2 - 1, size.Height - 1), New Point(0, size.Height - 1))
                        ' Closes the left side back up to where the top-left arc starts.
                        graphicsPath.AddLine(New Point(0, size.Height - 1), New Point(0, radius \ 2))
                        Dim b As System.Drawing.Drawing2D.LinearGradientBrush '渐变画笔
                        ' The gradient runs vertically from y = 0 to the bitmap height, with the
                        ' top colour at the top.
                        b = New System.Drawing.Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, size.Height), _gradientTopColor, _gradientBottomColor)
                        Try
                            Graphics.FillPath(b, graphicsPath) '填充
                        Finally
                            If b IsNot Nothing Then b.Dispose()
                        End Try

                        '画边框 - 从边线向内缩进
                        Dim whitePen As Pen = New Pen(_borderColor) '边框画笔
                        Try
                            whitePen.Width = borderWidth
                            ' Inset keeps the whole stroke inside the outline, so a wide border
                            ' grows inward instead of being cut off at the bitmap edge.
                            whitePen.Alignment = System.Drawing.Drawing2D.PenAlignment.Inset
                            Graphics.DrawPath(whitePen, graphicsPath)
                        Finally
                            If whitePen IsNot Nothing Then whitePen.Dispose()
                        End Try
                    End Using
                End Using
                Return bitMap
            Catch ex As Exception
                ' Frees the partly drawn bitmap and returns a 1×1 placeholder instead of
                ' rethrowing.
                If bitMap IsNot Nothing Then bitMap.Dispose()
                Return New Bitmap(1, 1)
            End Try

        End Function


        ''' <summary>
        ''' 创建气泡背景（右下直角）
        ''' </summary>
        ''' <param name="size">背景大小</param>
        ''' <param name="radius">圆角大小</param>
        ''' <param name="_gradientTopColor">渐变顶色</param>
        ''' <param name="_gradientBottomColor">渐变底色</param>
        ''' <param name="_borderColor">边框颜色</param>
        ''' <param name="borderWidth">边框宽度</param>
        ''' <returns></returns>
        Private Shared Function CreateRoundedBadgeAlt(
                                            ByVal size As Size,
                                            ByVal radius As Integer,
                                            ByVal _gradientTopColor As Color,
                                            ByVal _gradientBottomColor As Color,
                                            ByVal _borderColor As Color,
                                             Optional ByVal borderWidth As Integer = 1) As Bitmap
            Dim bitMap As Bitmap = Nothing
            Try
                bitMap = New Bitmap(size.Width, size.Height) ''底图

                Using Graphics As Graphics = Graphics.FromImage(bitMap)
                    Graphics.Clip = New Region(New Rectangle(0, 0, size.Width, size.Height))
                    ''设置高质量,低速度呈现平滑程度
                    Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
                    Using graphicsPath As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath()

                        '画3个弧线+4条边,组成一个闭合图形
                        graphicsPath.AddArc(New Rectangle(0, 0, radius, radius), 180, 90)
                        graphicsPath.AddLine(New Point(radius \ 2, 0), New Point(size.Width - radius \ 2, 0))
                        graphicsPath.AddArc(New Rectangle(size.Width - radius - 1, 0, radius, radius), -90, 90)
                        ' The right edge runs straight down to the bottom row, Height - 1, leaving
                        ' the bottom-right corner square.
                        graphicsPath.AddLine(New Point(size.Width - 1, radius \ 2), New Point(size.Width - 1, size.Height - 1))
                        ' The bottom edge goes from that corner leftwards to radius \ 2, where the
                        ' bottom-left arc begins.
                        graphicsPath.AddLine(New Point(size.Width - 1, size.Height - 1), New Point(radius \ 2, size.Height - 1))
                        ' Sweeping from 90 to 180 degrees rounds the bottom-left corner, from the
                        ' bottom of its box up to its left middle.
                        graphicsPath.AddArc(New Rectangle(0, size.Height - radius - 1, radius, radius), 90, 90)
                        ' The left edge rises from Height - radius \ 2 - 1 to radius \ 2, meeting
                        ' the top-left arc to close the outline.
                        graphicsPath.AddLine(New Point(0, size.Height - radius \ 2 - 1), New Point(0, radius \ 2))

                        Dim b As System.Drawing.Drawing2D.LinearGradientBrush '渐变画笔
                        b = New System.Drawing.Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, size.Height), _gradientTopColor, _gradientBottomColor)

                        Try
                            Graphics.FillPath(b, graphicsPath) '填充
                        Finally
                            If b IsNot Nothing Then b.Dispose()
                        End Try

                        ''画边框 - 从边线向内缩进 
                        Dim whitePen As Pen = New Pen(_borderColor) '边框画笔
                        Try
                            whitePen.Width = borderWidth
                            ' As in the first function, Inset keeps the border within the shape
                            ' and the bitmap.
                            whitePen.Alignment = System.Drawing.Drawing2D.PenAlignment.Inset
                            Graphics.DrawPath(whitePen, graphicsPath)
                        Finally
                            If whitePen IsNot Nothing Then whitePen.Dispose()
                        End Try

                    End Using
                End Using
                Return bitMap
            Catch ex As Exception
                ' Same fallback: dispose the partial bitmap and hand back a 1×1 bitmap that the
                ' caller must also dispose.
                If bitMap IsNot Nothing Then bitMap.Dispose()
                Return New Bitmap(1, 1)
            End Try

        End Function

    End Class

End Namespace
