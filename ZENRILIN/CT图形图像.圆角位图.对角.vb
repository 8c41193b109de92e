' Draws gradient-filled, bordered shapes into new bitmaps, with only one diagonal pair of corners
' rounded. Each function builds a closed GraphicsPath from straight edges and two quarter arcs. It
' fills the path with a top-to-bottom linear gradient, then strokes it with an inset pen. Nested
' Finally blocks dispose the brush, pen, path and Graphics. Any exception, such as a zero or
' negative size that makes the Bitmap constructor throw, returns a 1×1 bitmap instead.
Imports System.Drawing.Drawing2D

Namespace ZENRILIN
Partial Class CT图形图像

    ''' <summary>
    ''' Rounds the top-right and bottom-left corners. The radius is the side of each arc's bounding
    ''' square, so the straight edges stop radius \ 2 short of a rounded corner.
    ''' </summary>
    Private Shared Function CreateGradientRoundedBitmap(ByVal imageSize As Size, ByVal radius As Integer, ByVal startColor As Color, ByVal endColor As Color, ByVal borderColor As Color, Optional ByVal borderWidth As Integer = 1) As Bitmap
        Dim canvas As Graphics, shapePath As GraphicsPath, borderPen As Pen, fillBrush As LinearGradientBrush
        Try
            Dim result As New Bitmap(imageSize.Width, imageSize.Height)
            canvas = Graphics.FromImage(result)
            Try
                canvas.SetClip(New Rectangle(0, 0, imageSize.Width, imageSize.Height))
                canvas.SmoothingMode = SmoothingMode.HighQuality
                shapePath = New GraphicsPath
                Try
                    shapePath.AddLine(New Point(0, 0), New Point(imageSize.Width - radius \ 2, 0))
                    ' With width 100, height 40 and radius 20, this arc lies in rectangle
                    ' (79,0,20,20). It runs clockwise from the square's top midpoint (89,0) to its
                    ' right midpoint (99,10), where the right edge continues.
                    shapePath.AddArc(New Rectangle(imageSize.Width - radius - 1, 0, radius, radius), -90, 90)
                    ' The right and bottom edges use Width - 1 and Height - 1, so the outline lies
                    ' on the last pixel column and row rather than outside the bitmap.
                    shapePath.AddLine(New Point(imageSize.Width - 1, radius \ 2), New Point(imageSize.Width - 1, imageSize.Height - 1))
                    shapePath.AddLine(New Point(imageSize.Width - 1, imageSize.Height - 1), New Point(radius \ 2, imageSize.Height - 1))
                    shapePath.AddArc(New Rectangle(0, imageSize.Height - radius - 1, radius, radius), 90, 90)
                    shapePath.AddLine(New Point(0, imageSize.Height - radius \ 2 - 1), New Point(0, 0))
                    ' The gradient is always vertical, with startColor at the top and endColor at
                    ' the bottom, whichever corners are rounded.
                    fillBrush = New LinearGradientBrush(New Point(0, 0), New Point(0, imageSize.Height), startColor, endColor)
                    Try
                        canvas.FillPath(fillBrush, shapePath)
                    Finally
                        fillBrush?.Dispose()
                    End Try
                    borderPen = New Pen(borderColor)
                    Try
                        borderPen.Width = borderWidth
                        ' Inset alignment keeps the stroke inside the path, so a border wider than
                        ' one pixel is not cut off at the bitmap edges.
                        borderPen.Alignment = PenAlignment.Inset
                        canvas.DrawPath(borderPen, shapePath)
                    Finally
                        borderPen?.Dispose()
                    End Try
                Finally
                    shapePath?.Dispose()
                End Try
            Finally
                canvas?.Dispose()
            End Try
            Return result
        Catch ex As Exception
            Return New Bitmap(1, 1)
        End Try
    End Function

    ''' <summary>
    ''' Rounds the top-left and bottom-right corners instead, with the same fill, border and failure
    ''' behaviour as the function above.
    ''' </summary>
    Private Shared Function CreateRoundedOutlineBitmap(ByVal imageSize As Size, ByVal radius As Integer, ByVal startColor As Color, ByVal endColor As Color, ByVal borderColor As Color, Optional ByVal borderWidth As Integer = 1) As Bitmap
        Dim canvas As Graphics, shapePath As GraphicsPath, borderPen As Pen, fillBrush As LinearGradientBrush
        Try
            Dim result As New Bitmap(imageSize.Width, imageSize.Height)
            canvas = Graphics.FromImage(result)
            Try
                canvas.Clip = New Region(New Rectangle(0, 0, imageSize.Width, imageSize.Height))
                canvas.SmoothingMode = SmoothingMode.HighQuality
                shapePath = New GraphicsPath
                Try
                    ' The figure starts with the top-left arc, from (0, radius \ 2) up to (radius
                    ' \ 2, 0). The last left edge therefore ends where the figure began.
                    shapePath.AddArc(New Rectangle(0, 0, radius, radius), 180, 90)
                    shapePath.AddLine(New Point(radius \ 2, 0), New Point(imageSize.Width - 1, 0))
                    shapePath.AddLine(New Point(imageSize.Width - 1, 0), New Point(imageSize.Width - 1, imageSize.Height - radius \ 2))
                    ' GraphicsPath joins each new arc or line to the previous end point with a
                    ' straight segment, so the figure stays one connected outline.
                    shapePath.AddArc(New Rectangle(imageSize.Width - radius - 1, imageSize.Height - radius - 1, radius, radius), 0, 90)
                    shapePath.AddLine(New Point(imageSize.Width - radius - radius \ 2 - 1, imageSize.Height - 1), New Point(0, imageSize.Height - 1))
                    shapePath.AddLine(New Point(0, imageSize.Height - 1), New Point(0, radius \ 2))
                    fillBrush = New LinearGradientBrush(New Point(0, 0), New Point(0, imageSize.Height), startColor, endColor)
                    Try
                        canvas.FillPath(fillBrush, shapePath)
                    Finally
                        fillBrush?.Dispose()
                    End Try
                    borderPen = New Pen(borderColor)
                    Try
                        borderPen.Width = borderWidth
                        borderPen.Alignment = PenAlignment.Inset
                        canvas.DrawPath(borderPen, shapePath)
                    Finally
                        borderPen?.Dispose()
                    End Try
                Finally
                    shapePath?.Dispose()
                End Try
            Finally
                canvas?.Dispose()
            End Try
            Return result
        Catch ex As Exception
            ' Both failure paths return a real 1×1 bitmap, so callers never receive Nothing.
            Return New Bitmap(1, 1)
        End Try
    End Function

End Class
End Namespace
