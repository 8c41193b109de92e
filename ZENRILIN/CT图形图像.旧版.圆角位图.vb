' Builds rounded-rectangle shapes with GDI+. BuildCornerPath returns a GraphicsPath placed at an
' offset, and the first CreateGradientBitmap paints the same outline at the origin into a new
' bitmap, with a vertical two-color gradient fill and an inset border. The overload matches a
' combination of corner flags and hands its unchanged arguments to a separate builder for that
' combination. radius is the width and height of each corner arc's bounding box, so each corner
' curves over radius\2 pixels per side. On failure, the path builder returns Nothing and the
' bitmap builder returns a 1x1 bitmap.
Imports System.Drawing.Drawing2D

Namespace ZENRILIN
Partial Class CT图形图像
    '☆☆☆---=强大的形状转换器-！！！---========================================================================================================================================================================================================================================================
    Friend Shared Function BuildCornerPath(ByVal rect As Size, ByVal radius As Integer, ByVal location As Point) As GraphicsPath
        ' Any exception is swallowed and Nothing is returned, so callers must check the result
        ' before filling or drawing it.
        Try
            Dim path As GraphicsPath = New GraphicsPath()
            ' With radius 0 the rectangle spans the full width and height. The rounded branch
            ' keeps the right and bottom edges at Width-1 and Height-1.
            If radius = 0 Then
                path.AddRectangle(New Rectangle(location.X, location.Y, rect.Width, rect.Height))
            Else
                ' Example with size 100x40, radius 10 and location (5,5): the top-left arc box is
                ' (5,5,10,10) and sweeps from 180 to 270 degrees, ending at (10,5), where the top
                ' line starts.
                path.AddArc(New Rectangle(location.X, location.Y, radius, radius), 180, 90)
                path.AddLine(New Point(radius \ 2 + location.X, location.Y), New Point(rect.Width - radius \ 2 + location.X, location.Y))
                ' In the same example this box starts at x = 100-10-1+5 = 94, so the arc reaches
                ' the right edge at x = 104.
                path.AddArc(New Rectangle(rect.Width - radius - 1 + location.X, location.Y, radius, radius), -90, 90)
                ' The right edge sits at Width-1+X, which is 104 in the example, and runs between
                ' the two right-hand arcs.
                path.AddLine(New Point(rect.Width - 1 + location.X, radius \ 2 + location.Y), New Point(rect.Width - 1 + location.X, rect.Height - radius \ 2 + location.Y))
                path.AddArc(New Rectangle(rect.Width - radius - 1 + location.X, rect.Height - radius - 1 + location.Y, radius, radius), 0, 90)
                ' No bottom line is added, because within one figure GraphicsPath joins the end of
                ' the previous arc to the start of this one with a straight segment.
                path.AddArc(New Rectangle(location.X, rect.Height - radius - 1 + location.Y, radius, radius), 90, 90)
                ' The line ends where the first arc began, so the outline looks closed even though
                ' the figure is left open.
                path.AddLine(New Point(location.X, rect.Height - radius \ 2 - 1 + location.Y), New Point(location.X, radius \ 2 + location.Y))
            End If
            ' The caller owns the returned path and must dispose it.
            Return path
        Catch
            Return Nothing
        End Try
    End Function

    '☆☆☆---=创建背景效果-！！！---========================================================================================================================================================================================================================================================
    Friend Shared Function CreateGradientBitmap(ByVal rect As Size, ByVal radius As Integer, ByVal left_Color As Color, ByVal right_Color As Color, ByVal border_Color As Color, Optional ByVal borderWidth As Integer = 1) As Bitmap
        Dim result As Bitmap = Nothing
        Try
            ' The bitmap has exactly the requested size, and a zero or negative size throws into
            ' the Catch below.
            result = New Bitmap(rect.Width, rect.Height)
            Using g As Graphics = Graphics.FromImage(result)
                g.SetClip(New Region(New Rectangle(0, 0, rect.Width, rect.Height)), CombineMode.Replace)
                g.SmoothingMode = SmoothingMode.HighQuality
                Using path As GraphicsPath = New GraphicsPath()
                    ' This is the same geometry as BuildCornerPath with location (0,0), written
                    ' out inline.
                    If radius = 0 Then
                        path.AddRectangle(New Rectangle(0, 0, rect.Width, rect.Height))
                    Else
                        path.AddArc(New Rectangle(0, 0, radius, radius), 180, 90)
                        path.AddLine(New Point(radius \ 2, 0), New Point(rect.Width - radius \ 2, 0))
                        path.AddArc(New Rectangle(rect.Width - radius - 1, 0, radius, radius), -90, 90)
                        path.AddLine(New Point(rect.Width - 1, radius \ 2), New Point(rect.Width - 1, rect.Height - radius \ 2))
                        path.AddArc(New Rectangle(rect.Width - radius - 1, rect.Height - radius - 1, radius, radius), 0, 90)
                        path.AddArc(New Rectangle(0, rect.Height - radius - 1, radius, radius), 90, 90)
                        path.AddLine(New Point(0, rect.Height - radius \ 2 - 1), New Point(0, radius \ 2))
                    End If
                    ' The gradient runs from (0,0) to (0,Height), so left_Color is the top color
                    ' and right_Color the bottom color.
                    Using brush As LinearGradientBrush = New LinearGradientBrush(New Point(0, 0), New Point(0, rect.Height), left_Color, right_Color)
                        g.FillPath(brush, path)
                    End Using
                    Using borderPen As Pen = New Pen(border_Color)
                        borderPen.Width = borderWidth
                        ' Inset alignment draws the stroke inside the outline, so a wider border
                        ' stays within the bitmap.
                        borderPen.Alignment = PenAlignment.Inset
                        g.DrawPath(borderPen, path)
                    End Using
                End Using
            End Using
            ' The caller owns the returned bitmap.
            Return result
        Catch
            ' The partially built bitmap is released, and a 1x1 bitmap is returned so that callers
            ' never receive Nothing.
            If result IsNot Nothing Then result.Dispose()
            Return New Bitmap(1, 1)
        End Try
    End Function

    '配合 圆角位置 生成背景位置
    Friend Shared Function CreateGradientBitmap(ByVal rect As Size,
                                         ByVal radius As Integer,
                                         ByVal F_圆角位置 As 圆角位置,
                                         ByVal left_Color As Color,
                                         ByVal right_Color As Color,
                                         ByVal border_Color As Color,
                                         Optional ByVal borderWidth As Integer = 1) As Bitmap
        ' Each Case matches one exact combination of flag bits; for example, 左上 Or 右上 matches only
        ' when both are set and no other bits are.
        Select Case F_圆角位置
            Case 圆角位置.所有
                Return CreateAllCornersBitmap(rect, radius, left_Color, right_Color, border_Color, borderWidth)
            Case 圆角位置.左上
                Return CreateTopLeftBitmap(rect, radius, left_Color, right_Color, border_Color, borderWidth)
            Case 圆角位置.右上
                Return CreateTopRightBitmap(rect, radius, left_Color, right_Color, border_Color, borderWidth)
            Case 圆角位置.左上 Or 圆角位置.右上
                Return CreateTopBitmap(rect, radius, left_Color, right_Color, border_Color, borderWidth)
            Case 圆角位置.右下
                Return CreateBottomRightBitmap(rect, radius, left_Color, right_Color, border_Color, borderWidth)
            Case 圆角位置.左上 Or 圆角位置.右下
                Return CreateTopLeftBottomRightBitmap(rect, radius, left_Color, right_Color, border_Color, borderWidth)
            Case 圆角位置.右上 Or 圆角位置.右下
                Return CreateRightBitmap(rect, radius, left_Color, right_Color, border_Color, borderWidth)
            Case 圆角位置.左上 Or 圆角位置.右上 Or 圆角位置.右下
                Return CreateNoBottomLeftBitmap(rect, radius, left_Color, right_Color, border_Color, borderWidth)
            Case 圆角位置.左下
                Return CreateBottomLeftBitmap(rect, radius, left_Color, right_Color, border_Color, borderWidth)
            Case 圆角位置.左上 Or 圆角位置.左下
                Return CreateLeftBitmap(rect, radius, left_Color, right_Color, border_Color, borderWidth)
            Case 圆角位置.右上 Or 圆角位置.左下
                Return CreateTopRightBottomLeftBitmap(rect, radius, left_Color, right_Color, border_Color, borderWidth)
            Case 圆角位置.左上 Or 圆角位置.右上 Or 圆角位置.左下
                Return CreateNoBottomRightBitmap(rect, radius, left_Color, right_Color, border_Color, borderWidth)
            Case 圆角位置.右下 Or 圆角位置.左下
                Return CreateBottomBitmap(rect, radius, left_Color, right_Color, border_Color, borderWidth)
            Case 圆角位置.左上 Or 圆角位置.右下 Or 圆角位置.左下
                Return CreateNoTopRightBitmap(rect, radius, left_Color, right_Color, border_Color, borderWidth)
            Case 圆角位置.右上 Or 圆角位置.右下 Or 圆角位置.左下
                Return CreateNoTopLeftBitmap(rect, radius, left_Color, right_Color, border_Color, borderWidth)
            ' Any value not listed above falls back to the same builder as 所有.
            Case Else
                Return CreateAllCornersBitmap(rect, radius, left_Color, right_Color, border_Color, borderWidth)
        End Select
    End Function

End Class
End Namespace
