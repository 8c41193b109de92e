' Two shared functions draw a bordered, gradient-filled bitmap whose outline is a rectangle with
' exactly one rounded corner: bottom-left in the first, top-left in the second. Each builds one
' GraphicsPath and fills it with a vertical gradient from the first colour at the top to the
' second at the bottom. The same path is then stroked with an inset pen. The functions share no
' state and can be called in any order. The returned bitmap is not disposed here.
Namespace ZENRILIN
Partial Class CT图形图像

    ''' <summary>
    ''' 创建按钮位图焦点
    ''' </summary>
    ''' <param name="大小">图片大小</param>
    ''' <param name="弧度">砖角弧度</param>
    ''' <param name="背景颜色1">背景颜色1</param>
    ''' <param name="背景颜色2">背景颜色2</param>
    ''' <param name="边线颜色">边线颜色</param>
    ''' <param name="边线宽度">边线宽度</param>
    ''' <returns>返回一个位图</returns>
    Private Shared Function CreateRoundedGradientBitmap3(ByVal 大小 As Size, ByVal 弧度 As Integer, ByVal 背景颜色1 As Color, ByVal 背景颜色2 As Color, ByVal 边线颜色 As Color, Optional ByVal 边线宽度 As Integer = 1) As Bitmap
        Try
            ' Path coordinates stop at Width-1 and Height-1, so the right and bottom edges fall on
            ' the last pixel column and row rather than outside the bitmap.
            Dim bit As New Bitmap(大小.Width, 大小.Height)
            Using g As Graphics = Graphics.FromImage(bit)
                g.SetClip(New Rectangle(0, 0, 大小.Width, 大小.Height))
                ' High-quality smoothing anti-aliases the arc, so the rounded corner does not look
                ' stair-stepped.
                g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                Using path As New Drawing2D.GraphicsPath
                    path.AddLine(New Point(0, 0), New Point(大小.Width - 1, 0))
                    path.AddLine(New Point(大小.Width - 1, 0), New Point(大小.Width - 1, 大小.Height - 1))
                    ' The bottom edge stops at 弧度\2, where the arc begins. For a 100x30 size and
                    ' 弧度 10, it ends at (5,29).
                    path.AddLine(New Point(大小.Width - 1, 大小.Height - 1), New Point(弧度 \ 2, 大小.Height - 1))
                    '左下角
                    path.AddArc(New Rectangle(0, 大小.Height - 弧度 - 1, 弧度, 弧度), 90, 90)
                    ' The start point (0, Height-弧度\2-1) is (0,24) for that example, which matches
                    ' the arc's end, so the left edge continues from the corner.
                    path.AddLine(New Point(0, 大小.Height - 弧度 \ 2 - 1), New Point(0, 0))
                    ' The gradient runs straight down from y=0 to y=Height, so colour changes only
                    ' vertically.
                    Using lg As New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, 大小.Height), 背景颜色1, 背景颜色2)
                        g.FillPath(lg, path)
                    End Using
                    Using pen As New Pen(边线颜色)
                        pen.Width = 边线宽度
                        ' Inset alignment keeps wider borders inside the path instead of letting
                        ' half the pen width fall outside it.
                        pen.Alignment = Drawing2D.PenAlignment.Inset
                        g.DrawPath(pen, path)
                    End Using
                End Using
            End Using
            Return bit
        Catch
            ' Any exception, such as a zero-sized Bitmap, yields a 1x1 bitmap instead of Nothing.
            Return New Bitmap(1, 1)
        End Try
    End Function

    ''' <summary>
    ''' 创建按钮位图普通状态
    ''' </summary>
    ''' <param name="大小">图片大小</param>
    ''' <param name="弧度">砖角弧度</param>
    ''' <param name="背景颜色1">背景颜色1</param>
    ''' <param name="背景颜色2">背景颜色2</param>
    ''' <param name="边线颜色">边线颜色</param>
    ''' <param name="边线宽度">边线宽度</param>
    ''' <returns>返回一个位图</returns>
    Private Shared Function CreateRoundedGradientTile(ByVal 大小 As Size, ByVal 弧度 As Integer, ByVal 背景颜色1 As Color, ByVal 背景颜色2 As Color, ByVal 边线颜色 As Color, Optional ByVal 边线宽度 As Integer = 1) As Bitmap
        Try
            Dim bit As New Bitmap(大小.Width, 大小.Height)
            Using g As Graphics = Graphics.FromImage(bit)
                g.Clip = New Region(New Rectangle(0, 0, 大小.Width, 大小.Height))
                g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                Using path As New Drawing2D.GraphicsPath
                    '左上角
                    path.AddArc(New Rectangle(0, 0, 弧度, 弧度), 180, 90)
                    path.AddLine(New Point(弧度 \ 2, 0), New Point(大小.Width - 1, 0))
                    path.AddLine(New Point(大小.Width - 1, 0), New Point(大小.Width - 1, 大小.Height - 1))
                    path.AddLine(New Point(大小.Width - 1, 大小.Height - 1), New Point(0, 大小.Height - 1))
                    ' GraphicsPath joins this segment to the previous end (0,Height-1). Filling
                    ' closes the figure back to the arc start.
                    path.AddLine(New Point(0, 大小.Height - 弧度 \ 2 - 1), New Point(0, 弧度 \ 2))
                    Using lg As New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, 大小.Height), 背景颜色1, 背景颜色2)
                        g.FillPath(lg, path)
                    End Using
                    Using pen As New Pen(边线颜色)
                        pen.Width = 边线宽度
                        pen.Alignment = Drawing2D.PenAlignment.Inset
                        g.DrawPath(pen, path)
                    End Using
                End Using
            End Using
            Return bit
        Catch
            Return New Bitmap(1, 1)
        End Try
    End Function
End Class
End Namespace
