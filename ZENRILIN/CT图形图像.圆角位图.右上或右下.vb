' Renders tab-shaped bitmaps with one rounded right-hand corner: the gradient variant rounds the
' top-right corner and the bordered variant rounds the bottom-right. Both trace a closed
' GraphicsPath from the top-left corner, fill it with a vertical gradient, and then stroke it with
' an inset pen. Each returns a new bitmap, or a 1×1 bitmap if any step throws.
Imports System.Drawing.Drawing2D

Namespace ZENRILIN
Partial Friend Class CT图形图像
#Region "边框"
    Private Shared Function CreateGradientTabBitmap(size As Drawing.Size, radius As Integer, startColor As Color, endColor As Color, borderColor As Color, Optional borderWidth As Integer = 1) As Bitmap
        Try
            Dim bmp As New Bitmap(size.Width, size.Height)
            Using gr = Drawing.Graphics.FromImage(bmp)
                gr.Clip = New Drawing.Region(New Rectangle(0, 0, size.Width, size.Height))
                gr.SmoothingMode = Drawing.Drawing2D.SmoothingMode.HighQuality
                Using path As New Drawing2D.GraphicsPath
                    ' With Width 100 and radius 10, the line ends at (95,0). The arc rectangle is
                    ' (89,0,10,10), so the arc runs from (94,0) to (99,5), and the right edge
                    ' continues down from there.
                    path.AddLine(New Drawing.Point(0, 0), New Drawing.Point(size.Width - (radius \ 2), 0))
                    path.AddArc(New Rectangle(size.Width - radius - 1, 0, radius, radius), -90, 90)
                    path.AddLine(New Drawing.Point(size.Width - 1, (radius \ 2)), New Drawing.Point(size.Width - 1, size.Height - 1))
                    path.AddLine(New Drawing.Point(size.Width - 1, size.Height - 1), New Drawing.Point(0, size.Height - 1))
                    path.AddLine(New Drawing.Point(0, size.Height - 1), New Drawing.Point(0, 0))
                    ' The gradient spans y=0 to y=Height, so startColor fills the top row and
                    ' endColor the bottom.
                    Using brush = New LinearGradientBrush(New Drawing.Point(0, 0), New Drawing.Point(0, size.Height), startColor, endColor)
                        gr.FillPath(brush, path)
                    End Using
                    Using pen = New Pen(borderColor)
                        pen.Width = borderWidth
                        ' Inset keeps the stroke inside the outline, so a wide border at x=Width-1
                        ' or y=Height-1 is not cut off by the bitmap edge.
                        pen.Alignment = PenAlignment.Inset
                        gr.DrawPath(pen, path)
                    End Using
                End Using
            End Using
            Return bmp
        Catch ex As Exception
            ' A zero or negative size makes the Bitmap constructor throw and ends here.
            Return New Bitmap(1, 1)
        End Try
    End Function

    Private Shared Function CreateBorderedTabBitmap(size As Drawing.Size, radius As Integer, startColor As Color, endColor As Color, borderColor As Color, Optional borderWidth As Integer = 1) As Bitmap
        Try
            Dim bmp As New Bitmap(size.Width, size.Height)
            Using gr = Drawing.Graphics.FromImage(bmp)
                gr.Clip = New Drawing.Region(New Rectangle(0, 0, size.Width, size.Height))
                gr.SmoothingMode = Drawing.Drawing2D.SmoothingMode.HighQuality
                Using path As New Drawing2D.GraphicsPath
                    path.AddLine(New Drawing.Point(0, 0), New Drawing.Point(size.Width - 1, 0))
                    path.AddLine(New Drawing.Point(size.Width - 1, 0), New Drawing.Point(size.Width - 1, size.Height - radius \ 2))
                    ' With a 100×30 size and radius 10, the arc runs from (99,24) to (94,29). The
                    ' next line starts at (84,29), and GraphicsPath joins the two with a straight
                    ' segment.
                    path.AddArc(New Rectangle(size.Width - radius - 1, size.Height - radius - 1, radius, radius), 0, 90)
                    path.AddLine(New Drawing.Point(size.Width - radius - radius \ 2 - 1, size.Height - 1), New Drawing.Point(0, size.Height - 1))
                    path.AddLine(New Drawing.Point(0, size.Height - 1), New Drawing.Point(0, 0))
                    Using brush = New LinearGradientBrush(New Drawing.Point(0, 0), New Drawing.Point(0, size.Height), startColor, endColor)
                        gr.FillPath(brush, path)
                    End Using
                    Using pen = New Pen(borderColor)
                        pen.Width = borderWidth
                        pen.Alignment = PenAlignment.Inset
                        gr.DrawPath(pen, path)
                    End Using
                End Using
            End Using
            Return bmp
        Catch ex As Exception
            Return New Bitmap(1, 1)
        End Try
    End Function
#End Region
End Class
End Namespace
