' Builds bitmaps of a button shape rounded on one side only: one function rounds the two left
' corners and the other rounds the two right corners, leaving the opposite side square. Each
' function traces the outline as one GraphicsPath, fills it with a top-to-bottom gradient, then
' strokes it with the border pen so the border sits over the fill. A new bitmap is returned for
' the caller to own, or a 1x1 bitmap if drawing throws.
Imports System.Drawing.Drawing2D
Namespace ZENRILIN
Partial Friend Class CT图形图像


    ''' <summary>
    ''' Left-rounded variant. For a size of 100x30 with corner 10, the top-left arc in (0,0,10,10)
    ''' runs from 180 to 270 degrees and ends at (5,0), where the top edge starts. The bottom-left
    ''' arc in (0,19,10,10) ends at (0,24), where the left edge climbs back to (0,5).
    ''' </summary>
    Private Shared Function CreateCapsuleImage(支持groupbtn As Size, 按钮边角大小 As Integer, 按钮单元渐变色起点 As Color, 按钮单元渐变色终点 As Color, 按钮单元边框颜色 As Color, Optional 按钮单元线条大小 As Integer = 1) As System.Drawing.Bitmap
        Try
            Dim drawer As System.Drawing.Bitmap = New Bitmap(支持groupbtn.Width, 支持groupbtn.Height)
            Using g As Graphics = Graphics.FromImage(drawer)
                ' Limits drawing to the bitmap's own rectangle.
                g.Clip = New Region(New Rectangle(0, 0, 支持groupbtn.Width, 支持groupbtn.Height))
                g.SmoothingMode = SmoothingMode.HighQuality
                Using grSp As GraphicsPath = New GraphicsPath
                    grSp.AddArc(New Rectangle(0, 0, 按钮边角大小, 按钮边角大小), 180, 90) '左上角
                    grSp.AddLine(按钮边角大小 \ 2, 0, 支持groupbtn.Width - 1, 0) '上边缘
                    grSp.AddLine(支持groupbtn.Width - 1, 0, 支持groupbtn.Width - 1, 支持groupbtn.Height - 1) '右边缘
                    grSp.AddLine(支持groupbtn.Width - 1, 支持groupbtn.Height - 1, 按钮边角大小 \ 2, 支持groupbtn.Height - 1) '下边缘
                    grSp.AddArc(New Rectangle(0, 支持groupbtn.Height - 按钮边角大小 - 1, 按钮边角大小, 按钮边角大小), 90, 90) '左下角
                    grSp.AddLine(0, 支持groupbtn.Height - 按钮边角大小 \ 2 - 1, 0, 按钮边角大小 \ 2) '左边缘
                    ' The brush vector points straight down, so the start colour fills the top row
                    ' and the end colour the bottom row.
                    Using br As LinearGradientBrush = New LinearGradientBrush(New Point(0, 0), New Point(0, 支持groupbtn.Height), 按钮单元渐变色起点, 按钮单元渐变色终点)
                        g.FillPath(br, grSp)
                    End Using
                    Using p As Pen = New Pen(按钮单元边框颜色)
                        p.Width = 按钮单元线条大小
                        ' Inset asks for the stroke to fall inside the outline, so a wider line is
                        ' not cut off at the bitmap edge.
                        p.Alignment = System.Drawing.Drawing2D.PenAlignment.Inset
                        g.DrawPath(p, grSp)
                    End Using
                End Using
            End Using
            Return drawer
        Catch ex As Exception
            ' Callers always get a bitmap, even for a zero size.
            Return New Bitmap(1, 1)
        End Try
    End Function

    ''' <summary>
    ''' Right-rounded mirror. The path starts at the top-left, runs clockwise through the right-hand
    ''' arcs and returns to (0,0) along the straight left edge.
    ''' </summary>
    Private Shared Function RenderCapsuleImage(支持groupbtn As Size, 按钮边角大小 As Integer, 按钮单元渐变色起点 As Color, 按钮单元渐变色终点 As Color, 按钮单元边框颜色 As Color, Optional 按钮单元线条大小 As Integer = 1) As System.Drawing.Bitmap
        Try
            Dim drawer As System.Drawing.Bitmap = New Bitmap(支持groupbtn.Width, 支持groupbtn.Height)
            Using g As Graphics = Graphics.FromImage(drawer)
                g.Clip = New Region(New Rectangle(0, 0, 支持groupbtn.Width, 支持groupbtn.Height))
                g.SmoothingMode = SmoothingMode.HighQuality
                Using grSp As GraphicsPath = New GraphicsPath
                    grSp.AddLine(0, 0, 支持groupbtn.Width - 按钮边角大小 \ 2, 0) '上边缘
                    ' A start angle of -90 puts the arc's start at the top of its box and its end
                    ' on the right side; GraphicsPath joins it to the previous line.
                    grSp.AddArc(New Rectangle(支持groupbtn.Width - 按钮边角大小 - 1, 0, 按钮边角大小, 按钮边角大小), -90, 90) '右上角
                    grSp.AddLine(支持groupbtn.Width - 1, 按钮边角大小 \ 2, 支持groupbtn.Width - 1, 支持groupbtn.Height - 按钮边角大小 \ 2) '右边缘
                    grSp.AddArc(New Rectangle(支持groupbtn.Width - 按钮边角大小 - 1, 支持groupbtn.Height - 按钮边角大小 - 1, 按钮边角大小, 按钮边角大小), 0, 90) '右下角
                    grSp.AddLine(支持groupbtn.Width - 按钮边角大小 - 按钮边角大小 \ 2 - 1, 支持groupbtn.Height - 1, 0, 支持groupbtn.Height - 1) '下边缘
                    grSp.AddLine(0, 支持groupbtn.Height - 1, 0, 0) '左边缘
                    Using br As LinearGradientBrush = New LinearGradientBrush(New Point(0, 0), New Point(0, 支持groupbtn.Height), 按钮单元渐变色起点, 按钮单元渐变色终点)
                        g.FillPath(br, grSp)
                    End Using
                    Using p As Pen = New Pen(按钮单元边框颜色)
                        p.Width = 按钮单元线条大小
                        p.Alignment = System.Drawing.Drawing2D.PenAlignment.Inset
                        g.DrawPath(p, grSp)
                    End Using
                End Using
            End Using
            Return drawer
        Catch ex As Exception
            ' Same fallback as the left-rounded variant.
            Return New Bitmap(1, 1)
        End Try
    End Function



End Class
End Namespace
