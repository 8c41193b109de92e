' Both shared functions draw a gradient-filled, outlined shape onto a new bitmap of the requested
' size. The first rounds the bottom two corners and the second rounds the top two. Each builds one
' GraphicsPath from lines and quarter arcs whose bounding square has side int_Raidus, fills it
' with a vertical gradient, then strokes the same path with ColorP. Any exception returns a 1×1
' bitmap instead of propagating.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace ZENRILIN
Partial Public Class 图形图像
    ''' <summary>
    ''' 获取一个上边两角直角和下边两角圆弧的形状
    ''' </summary>
    ''' <param name="int_Size">背景图形大小</param>
    ''' <param name="int_Raidus">圆弧半径</param>
    Private Shared Function CreateGradientRoundedImage(int_Size As Size, int_Raidus As Integer, ColorC As Color, ColorE As Color, ColorP As Color, Optional int_Pen As Integer = 1) As Bitmap
        ' A zero or negative size makes the Bitmap constructor throw, which lands in the Catch and
        ' returns the 1×1 fallback.
        Try
            Dim bmp_Image As New Bitmap(int_Size.Width, int_Size.Height)
            Using Graphic As Graphics = Graphics.FromImage(bmp_Image)
                Using clipRegion As New Region(New Rectangle(0, 0, int_Size.Width, int_Size.Height))
                    ' Clipping to the full bitmap rectangle keeps all later drawing inside the
                    ' image bounds.
                    Graphic.SetClip(clipRegion, CombineMode.Replace)
                End Using
                Graphic.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                Using aGraphicsPath_Region As New Drawing2D.GraphicsPath
                    aGraphicsPath_Region.AddLine(New Point(0, 0), New Point(int_Size.Width, 0))
                    ' The arc boxes are int_Raidus wide, so the visible corner radius is
                    ' int_Raidus \ 2; for a 100×40 size with int_Raidus 10, each corner has radius
                    ' 5.
                    aGraphicsPath_Region.AddLine(New Point(int_Size.Width - 1, 0), New Point(int_Size.Width - 1, int_Size.Height - int_Raidus \ 2))
                    ' The sweep from 0 to 90 degrees traces the bottom-right corner; with the
                    ' example numbers its box is (89, 29, 10, 10).
                    aGraphicsPath_Region.AddArc(New Rectangle(int_Size.Width - int_Raidus - 1, int_Size.Height - int_Raidus - 1, int_Raidus, int_Raidus), 0, 90)
                    ' Consecutive segments in one GraphicsPath figure are joined automatically, so
                    ' small gaps between these endpoints and the arc ends are bridged.
                    aGraphicsPath_Region.AddLine(New Point(int_Size.Width - int_Raidus - int_Raidus \ 2 - 1, int_Size.Height - 1), New Point(int_Raidus \ 2, int_Size.Height - 1))
                    ' The sweep from 90 to 180 degrees traces the bottom-left corner.
                    aGraphicsPath_Region.AddArc(New Rectangle(0, int_Size.Height - int_Raidus - 1, int_Raidus, int_Raidus), 90, 90)
                    aGraphicsPath_Region.AddLine(New Point(0, int_Size.Height - int_Raidus \ 2 - 1), New Point(0, 0))
                    ' The gradient spans y = 0 to the full height, so ColorC shows at the top and
                    ' ColorE at the bottom.
                    Using grzc As New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, int_Size.Height), ColorC, ColorE)
                        Graphic.FillPath(grzc, aGraphicsPath_Region)
                    End Using
                    Using penstu As New Pen(ColorP)
                        penstu.Width = int_Pen
                        ' Inset alignment places the stroke on the inner side of the path.
                        penstu.Alignment = Drawing2D.PenAlignment.Inset
                        Graphic.DrawPath(penstu, aGraphicsPath_Region)
                    End Using
                End Using
            End Using
            ' The caller receives a new bitmap and is responsible for disposing it.
            Return bmp_Image
        Catch ex As Exception
            Return New Bitmap(1, 1)
        End Try
    End Function
    ''' <summary>
    ''' 获取一个上边两角圆弧和下边两角直角的形状
    ''' </summary>
    ''' <param name="int_Size">背景图形大小</param>
    ''' <param name="int_Raidus">圆弧半径</param>
    Private Shared Function CreateRoundedOutlineImage(int_Size As Size, int_Raidus As Integer, ColorC As Color, ColorE As Color, ColorP As Color, Optional int_Pen As Integer = 1) As Bitmap
        Try
            Dim bmp_Image As New Bitmap(int_Size.Width, int_Size.Height)
            Using Graphic As Graphics = Graphics.FromImage(bmp_Image)
                Using clipRegion As New Region(New Rectangle(0, 0, int_Size.Width, int_Size.Height))
                    Graphic.SetClip(clipRegion, CombineMode.Replace)
                End Using
                Graphic.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                Using aGraphicsPath_Region As New Drawing2D.GraphicsPath
                    ' The sweep from 180 to 270 degrees traces the top-left corner inside the box
                    ' at the origin.
                    aGraphicsPath_Region.AddArc(New Rectangle(0, 0, int_Raidus, int_Raidus), 180, 90)
                    aGraphicsPath_Region.AddLine(New Point(int_Raidus \ 2, 0), New Point(int_Size.Width - int_Raidus \ 2, 0))
                    ' The sweep from -90 to 0 degrees traces the top-right corner.
                    aGraphicsPath_Region.AddArc(New Rectangle(int_Size.Width - int_Raidus - 1, 0, int_Raidus, int_Raidus), -90, 90)
                    aGraphicsPath_Region.AddLine(New Point(int_Size.Width - 1, int_Raidus \ 2), New Point(int_Size.Width - 1, int_Size.Height - 1))
                    aGraphicsPath_Region.AddLine(New Point(int_Size.Width - 1, int_Size.Height - 1), New Point(0, int_Size.Height - 1))
                    ' The left edge rises to int_Raidus \ 2, where the top-left arc began, so the
                    ' outline returns to its start.
                    aGraphicsPath_Region.AddLine(New Point(0, int_Size.Height - 1), New Point(0, int_Raidus \ 2))
                    Using grzc As New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, int_Size.Height), ColorC, ColorE)
                        Graphic.FillPath(grzc, aGraphicsPath_Region)
                    End Using
                    Using penstu As New Pen(ColorP)
                        penstu.Width = int_Pen
                        penstu.Alignment = Drawing2D.PenAlignment.Inset
                        Graphic.DrawPath(penstu, aGraphicsPath_Region)
                    End Using
                End Using
            End Using
            Return bmp_Image
        Catch ex As Exception
            Return New Bitmap(1, 1)
        End Try
    End Function
End Class
End Namespace
