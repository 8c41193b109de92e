' Draws a bitmap with a top-to-bottom linear gradient inside a rounded outline that keeps one top
' corner square, then strokes that outline with an inset border. The two private shared builders
' differ only in which top corner stays square. The first rounds top-left, bottom-left and
' bottom-right and keeps top-right square. The second rounds top-right and both bottom corners and
' keeps top-left square. Each builds the path, fills it, strokes it, disposes its drawing objects
' and hands the bitmap to the caller, falling back to a 1x1 bitmap on any exception.
Imports System.Drawing.Drawing2D

Namespace ZENRILIN
Partial Public Class 图形图像
    ''' <summary>
    ''' With imageSize 100x40 and diameter 10, the arcs sit in (0,0,10,10), (89,29,10,10) and
    ''' (0,29,10,10), while the top line runs from (5,0) to (99,0), so the top-right corner is a
    ''' plain right angle.
    ''' </summary>
    Private Shared Function CreateGradientLeftRoundedBitmap(ByVal imageSize As Size, ByVal diameter As Integer,
                           ByVal startColor As Color, ByVal endColor As Color, ByVal borderColor As Color, Optional ByVal borderWidth As Integer = 1) As Bitmap
        Try
            ' A width or height of zero or less makes this constructor throw, which lands in the
            ' outer Catch.
            Dim bmp As New Bitmap(imageSize.Width, imageSize.Height)
            Dim gfx As Graphics = Graphics.FromImage(bmp)

            Try
                ' The clip covers the whole bitmap and replaces any earlier clip, so drawing stays
                ' within the bitmap bounds.
                Using clipRegion As New Region(New Rectangle(0, 0, imageSize.Width, imageSize.Height))
                    gfx.SetClip(clipRegion, CombineMode.Replace)
                End Using
                ' HighQuality antialiases the arcs and the curved parts of the border.
                gfx.SmoothingMode = SmoothingMode.HighQuality
                Dim borderPen As Pen
                Dim outline As GraphicsPath = Nothing
                Try
                    outline = New GraphicsPath
                    outline.AddArc(New Rectangle(0, 0, diameter, diameter), 180, 90)
                    outline.AddLine(New Point(diameter \ 2, 0), New Point(imageSize.Width - 1, 0))
                    ' Segments added to one figure are joined by GraphicsPath, so small gaps
                    ' between a line end and the next arc start become short connecting lines.
                    outline.AddLine(New Point(imageSize.Width - 1, 0), New Point(imageSize.Width - 1, imageSize.Height - diameter \ 2))
                    ' Subtracting 1 puts the right and bottom edges on the last pixel column and
                    ' row, since coordinates run from 0 to Width-1 and Height-1.
                    outline.AddArc(New Rectangle(imageSize.Width - diameter - 1, imageSize.Height - diameter - 1, diameter, diameter), 0, 90)
                    outline.AddLine(New Point(imageSize.Width - diameter - diameter \ 2 - 1, imageSize.Height - 1), New Point(diameter \ 2, imageSize.Height - 1))
                    outline.AddArc(New Rectangle(0, imageSize.Height - diameter - 1, diameter, diameter), 90, 90)
                    outline.AddLine(New Point(0, imageSize.Height - diameter \ 2 - 1), New Point(0, diameter \ 2))
                    ' The gradient is vertical, from startColor at y=0 to endColor at the bottom
                    ' edge, so every row is one colour.
                    Using fillBrush As New LinearGradientBrush(New Point(0, 0),
                                                     New Point(0, imageSize.Height), startColor, endColor)
                        gfx.FillPath(fillBrush, outline)
                    End Using

                    borderPen = New Pen(borderColor)
                    Try
                        borderPen.Width = borderWidth
                        ' Inset puts the stroke on the inner side of the outline, so a wider
                        ' border grows inward instead of being cut off by the clip.
                        borderPen.Alignment = PenAlignment.Inset
                        gfx.DrawPath(borderPen, outline)
                    Finally
                        If borderPen IsNot Nothing Then borderPen.Dispose()
                    End Try
                Finally
                    If outline IsNot Nothing Then outline.Dispose()
                End Try
                ' Returning inside the Try still runs the Finally blocks, so the Graphics is
                ' disposed while the bitmap goes to the caller, who owns and must dispose it.
                Return bmp
            Finally
                If gfx IsNot Nothing Then gfx.Dispose()
            End Try
        Catch ex As Exception
            ' Any failure yields a fresh 1x1 bitmap instead of an exception, so callers always get
            ' a non-null image; the partly drawn bitmap is discarded.
            Return New Bitmap(1, 1)
        End Try
    End Function
    ''' <summary>
    ''' Same steps as the method above, but the path starts at the square top-left corner (0,0) and
    ''' rounds the top-right with an arc starting at -90 degrees.
    ''' </summary>
    Private Shared Function CreateGradientRoundedBitmap(ByVal imageSize As Size, ByVal diameter As Integer,
                           ByVal startColor As Color, ByVal endColor As Color, ByVal borderColor As Color, Optional ByVal borderWidth As Integer = 1) As Bitmap
        Try
            Dim bmp As Bitmap = New Bitmap(imageSize.Width, imageSize.Height)
            Dim gfx As Graphics = Graphics.FromImage(bmp)

            Try
                Using clipRegion As New Region(New Rectangle(0, 0, imageSize.Width, imageSize.Height))
                    gfx.SetClip(clipRegion, CombineMode.Replace)
                End Using
                gfx.SmoothingMode = SmoothingMode.HighQuality
                Dim outline As GraphicsPath = Nothing
                Try
                    outline = New GraphicsPath
                    outline.AddLine(New Point(0, 0), New Point(imageSize.Width - diameter \ 2, 0))
                    outline.AddArc(New Rectangle(imageSize.Width - diameter - 1, 0, diameter, diameter), -90, 90)
                    outline.AddLine(New Point(imageSize.Width - 1, diameter \ 2), New Point(imageSize.Width - 1, imageSize.Height - diameter \ 2))
                    outline.AddArc(New Rectangle(imageSize.Width - diameter - 1, imageSize.Height - diameter - 1, diameter, diameter), 0, 90)
                    outline.AddLine(New Point(imageSize.Width - diameter - diameter \ 2 - 1, imageSize.Height - 1), New Point(diameter \ 2, imageSize.Height - 1))
                    outline.AddArc(New Rectangle(0, imageSize.Height - diameter - 1, diameter, diameter), 90, 90)
                    ' Ending at (0,0) returns to the path's start point, so the stroked outline
                    ' closes without CloseFigure.
                    outline.AddLine(New Point(0, imageSize.Height - diameter \ 2 - 1), New Point(0, 0))
                    Using fillBrush As New LinearGradientBrush(New Point(0, 0),
                                                     New Point(0, imageSize.Height), startColor, endColor)
                        gfx.FillPath(fillBrush, outline)
                    End Using
                    Dim borderPen As Pen = New Pen(borderColor)
                    Try
                        borderPen.Width = borderWidth
                        borderPen.Alignment = PenAlignment.Inset
                        gfx.DrawPath(borderPen, outline)
                    Finally
                        If borderPen IsNot Nothing Then borderPen.Dispose()
                    End Try
                Finally
                    If outline IsNot Nothing Then outline.Dispose()
                End Try
                Return bmp
            Finally
                If gfx IsNot Nothing Then gfx.Dispose()
            End Try
        Catch ex As Exception
            Return New Bitmap(1, 1)
        End Try
    End Function

End Class
End Namespace
