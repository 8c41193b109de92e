' Builds a bitmap holding a rectangle with two diagonally opposite rounded corners, filled with a
' vertical two-colour gradient and outlined by a pen. Both functions follow the same order: create
' the bitmap, clip to its bounds with anti-aliasing on, build one closed GraphicsPath, fill it
' with the brush, then stroke it with the pen. The first rounds the top-right and bottom-left
' corners and the second rounds the top-left and bottom-right. On any exception, either one
' returns a 1x1 bitmap instead of throwing.
Imports System.Drawing.Drawing2D

Namespace ZENRILIN
Partial Public Class 图形图像

#Region "GDI圆角编程任务"

#Region "去除锯齿"
    ''' <summary>
    ''' The path runs clockwise from the square top-left corner. e is the diameter of each corner
    ''' arc, so each straight edge stops e \ 2 short of a rounded corner.
    ''' </summary>
    Private Shared Function RenderGradientRoundedBitmap(b As Size, e As Integer, g As Color, i As Color, k As Color, Optional l As Integer = 1) As Bitmap '去除锯齿

        Try '开始处理异常
            Dim 新图形 As New Bitmap(b.Width, b.Height) '创建一个空白图片
            Dim 图形 As Graphics = Graphics.FromImage(新图形) '创建一个空白画布
            Try
                ' Replace discards any earlier clip, so drawing is confined to exactly the
                ' bitmap's area.
                Dim 区域 As New Region(New Rectangle(0, 0, b.Width, b.Height))
                图形.SetClip(区域, CombineMode.Replace) '与底盘相同的大小,替换的方式
                图形.SmoothingMode = SmoothingMode.HighQuality '改变图形角度为高质量 抗锯齿

                Dim 轨迹 As New GraphicsPath '画笔轨迹  
                ' Example with b = 100x40 and e = 10: the top edge runs (0,0)-(95,0). The arc box
                ' (89,0,10,10) sweeps from its top point to its right point (99,5). The right edge
                ' then continues from (99,5) down to the square corner at (99,39).
                Try  '开始设置轨迹   
                    轨迹.AddLine(New Point(0, 0), New Point(b.Width - (e \ 2), 0))
                    轨迹.AddArc(New Rectangle(b.Width - e - 1, 0, e, e), -90, 90)
                    轨迹.AddLine(New Point(b.Width - 1, (e \ 2)), New Point(b.Width - 1, b.Height - 1))
                    轨迹.AddLine(New Point(b.Width - 1, b.Height - 1), New Point(e \ 2, b.Height - 1))
                    '当圆形的大小差一个像素的时候,左上角的点 是落在顶部的。因此当设置边框的时候出现了两个点，一个落在顶部，一个落在左边，这就是为什么出现这个问题的原因
                    轨迹.AddArc(New Rectangle(0, b.Height - e - 1, e, e), 90, 90)
                    轨迹.AddLine(New Point(0, b.Height - (e \ 2) - 1), New Point(0, 0))
                    ' Both points share x = 0, so colour g at the top blends into colour i at the
                    ' bottom. The blend changes only down the height.
                    Dim 画刷 As New LinearGradientBrush(New Point(0, 0), New Point(0, b.Height), g, i)   '添加画刷
                    Try
                        图形.FillPath(画刷, 轨迹) '绘制底盘
                    Finally
                        If (画刷 IsNot Nothing) Then
                            画刷.Dispose()
                        End If
                    End Try

                    ' The border has colour k and width l. Filling happens before stroking, so the
                    ' border is drawn on top of the gradient.
                    Dim 画笔 As New Pen(k) '添加画笔
                    Try
                        画笔.Width = l  '宽度
                        画笔.Alignment = PenAlignment.Inset   '边框的排列方式
                        图形.DrawPath(画笔, 轨迹) '画出轨迹  
                    Finally
                        If (画笔 IsNot Nothing) Then
                            画笔.Dispose()
                        End If
                    End Try

                Finally
                    If (轨迹 IsNot Nothing) Then
                        轨迹.Dispose()
                    End If
                End Try
            Finally
                If (图形 IsNot Nothing) Then
                    图形.Dispose()
                End If
            End Try
            ' The Graphics object is disposed before this return. The caller receives a finished
            ' bitmap and owns it.
            Return 新图形

        Catch ex As System.Exception   '捕捉异常
            ' A failure, such as a zero or negative size, is written only to debug output. The
            ' caller still gets a usable 1x1 bitmap in place of an exception.
            Debug.Print(ex.ToString())
            Return New Bitmap(1, 1)
        End Try
    End Function
#End Region
#Region "有锯齿"
    ''' <summary>
    ''' This works like the function above but mirrors the shape, so the top-left and bottom-right
    ''' corners are the rounded ones. It uses the same parameters, gradient direction and pen
    ''' settings.
    ''' </summary>
    Private Shared Function RenderGradientRoundedBitmapAlt(b As Size, e As Integer, g As Color, i As Color, k As Color, Optional l As Integer = 1) As Bitmap '有锯齿
        Try '开始处理异常
            Dim 新图形 As New Bitmap(b.Width, b.Height) '创建一个空白图片
            Dim 图形 As Graphics = Graphics.FromImage(新图形)   '创建一个空白画布
            Try
                Dim 区域 As New Region(New Rectangle(0, 0, b.Width, b.Height))
                图形.SetClip(区域, CombineMode.Replace) '与底盘相同的大小,替换的方式
                图形.SmoothingMode = SmoothingMode.HighQuality '改变图形角度为高质量 抗锯齿

                Dim 轨迹 As New GraphicsPath   '画笔轨迹
                ' The first arc sweeps from the left point of the box (0,0,e,e) to its top point.
                ' The top edge then starts at x = e \ 2.
                Try      '开始设置轨迹
                    轨迹.AddArc(New Rectangle(0, 0, e, e), 180, 90)
                    轨迹.AddLine(New Point(e \ 2, 0), New Point(b.Width - 1, 0))
                    轨迹.AddLine(New Point(b.Width - 1, 0), New Point(b.Width - 1, b.Height - (e \ 2)))
                    轨迹.AddArc(New Rectangle(b.Width - e - 1, b.Height - e - 1, e, e), 0, 90)
                    轨迹.AddLine(New Point(b.Width - e - (e \ 2) - 1, b.Height - 1), New Point(0, b.Height - 1))
                    轨迹.AddLine(New Point(0, b.Height - 1), New Point(0, e \ 2))

                    ' This is the same vertical gradient, going from g at the top to i at the
                    ' bottom.
                    Dim 画刷 As New LinearGradientBrush(New Point(0, 0), New Point(0, b.Height), g, i) '添加画刷

                    Try      '开始绘制底盘
                        图形.FillPath(画刷, 轨迹)
                    Finally
                        If (画刷 IsNot Nothing) Then
                            画刷.Dispose()
                        End If
                    End Try


                    Dim 画笔 As New Pen(k)      '添加画笔
                    Try       '开始绘制边框
                        画笔.Width = l   '宽度
                        画笔.Alignment = PenAlignment.Inset    '边框的排列方式
                        图形.DrawPath(画笔, 轨迹)
                    Finally
                        If (画笔 IsNot Nothing) Then
                            画笔.Dispose()
                        End If
                    End Try

                Finally
                    If (轨迹 IsNot Nothing) Then
                        轨迹.Dispose()
                    End If
                End Try
            Finally
                If (图形 IsNot Nothing) Then
                    图形.Dispose()
                End If
            End Try
            ' The caller owns the returned bitmap.
            Return 新图形
        Catch ex As System.Exception   '捕捉异常
            ' As above, the error goes only to debug output and a 1x1 bitmap is returned.
            Debug.Print(ex.ToString())
            Return New Bitmap(1, 1)
        End Try
    End Function
#End Region
#End Region
End Class
End Namespace
