' Builds GDI+ GraphicsPath outlines of a rectangle of size b in which the chosen corners are
' quarter-circle arcs of diameter e and the other corners stay square. Each function creates a new
' path and adds its segments clockwise. GDI+ joins each added segment to the end of the previous
' one within the single open figure. The far edges sit at Width - 1 and Height - 1 so the outline
' stays inside the pixel area. Any exception while building makes a function return Nothing, so
' callers must check the result before using it.
Namespace ZENRILIN
Partial Public Class 图形图像
    ''' <summary>
    ''' Rounds only the top-right corner. Example with b = 100x40 and e = 20: the top line runs to x
    ''' = 90 and the arc box is (79, 0, 20, 20). The arc sweeps clockwise 90 degrees from -90
    ''' (straight up) and ends at (99, 10), which is where the right edge starts, at y = e \ 2 = 10.
    ''' </summary>
    Private Shared Function CreateTopRightRoundedPath(ByVal b As Size, ByVal e As Integer) As System.Drawing.Drawing2D.GraphicsPath
        Try
            Dim graphicsPath As New System.Drawing.Drawing2D.GraphicsPath
            graphicsPath.AddLine(0, 0, b.Width - e \ 2, 0) '画上边直线
            graphicsPath.AddArc(New Rectangle(b.Width - e - 1, 0, e, e), -90, 90) '1/4圆
            graphicsPath.AddLine(b.Width - 1, e \ 2, b.Width - 1, b.Height - 1) '右边的直线
            graphicsPath.AddLine(b.Width - 1, b.Height - 1, 0, b.Height - 1) '绘制下直线
            graphicsPath.AddLine(0, b.Height - 1, 0, 0) '绘制左边的直线

            Return graphicsPath
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Rounds only the bottom-right corner. The arc starts at angle 0 on the right side of its box
    ''' and sweeps clockwise down to the bottom, between the right edge and the bottom edge.
    ''' </summary>
    Private Shared Function CreateBottomRightRoundedPath(ByVal b As Size, ByVal e As Integer) As System.Drawing.Drawing2D.GraphicsPath
        Try
            Dim graphicsPath As New System.Drawing.Drawing2D.GraphicsPath
            graphicsPath.AddLine(0, 0, b.Width - 1, 0) '左上
            graphicsPath.AddLine(b.Width - 1, 0, b.Width - 1, b.Height - e \ 2) '下一个直线
            graphicsPath.AddArc(New Rectangle(b.Width - e - 1, b.Height - e - 1, e, e), 0, 90) '1/4圆
            ' The bottom line starts at x = Width - (e + e \ 2 + 1) rather than at the arc's end
            ' point, and the figure's automatic joining supplies the straight piece in between.
            graphicsPath.AddLine(b.Width - (e + (e \ 2) + 1), b.Height - 1, 0, b.Height - 1) '绘制下直线
            graphicsPath.AddLine(0, b.Height - 1, 0, 0) '绘制左边的直线
            Return graphicsPath
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Rounds only the bottom-left corner. The path runs along the top, right and bottom edges,
    ''' then takes the arc from 90 (bottom) to 180 (left), and the left edge then climbs back to the
    ''' origin.
    ''' </summary>
    Private Shared Function CreateBottomLeftRoundedPath(ByVal b As Size, ByVal e As Integer) As System.Drawing.Drawing2D.GraphicsPath
        Try
            Dim graphicsPath As New System.Drawing.Drawing2D.GraphicsPath
            graphicsPath.AddLine(0, 0, b.Width - 1, 0) '左上 
            graphicsPath.AddLine(b.Width - 1, 0, b.Width - 1, b.Height - 1) '右直线
            graphicsPath.AddLine(b.Width - 1, b.Height - 1, e \ 2, b.Height - 1) '下直线
            graphicsPath.AddArc(New Rectangle(0, b.Height - e - 1, e, e), 90, 90) '1/4圆
            graphicsPath.AddLine(0, b.Height - e \ 2 - 1, 0, 0) '绘制左边的直线
            Return graphicsPath
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Shared Function CreateTopLeftRoundedPath(ByVal b As Size, ByVal e As Integer) As System.Drawing.Drawing2D.GraphicsPath
        Try
            Dim graphicsPath As New System.Drawing.Drawing2D.GraphicsPath
            ' Starts with the arc from 180 (left) to 270 (top), so the path begins at (0, e \ 2)
            ' and the top edge continues from x = e \ 2.
            graphicsPath.AddArc(New Rectangle(0, 0, e, e), 180, 90) '1/4圆
            graphicsPath.AddLine(e \ 2, 0, b.Width - 1, 0) '顶直线
            graphicsPath.AddLine(b.Width - 1, 0, b.Width - 1, b.Height - 1) '右直线
            graphicsPath.AddLine(b.Width - 1, b.Height - 1, 0, b.Height - 1) '底直线
            graphicsPath.AddLine(0, b.Height - e \ 2 - 1, 0, e \ 2) '绘制左边的直线
            Return graphicsPath
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Rounds the top-right and bottom-left corners, using the same segments as the two
    ''' single-corner builders in one clockwise pass.
    ''' </summary>
    Private Shared Function CreateTopRightAndBottomLeftRoundedPath(ByVal b As Size, ByVal e As Integer) As System.Drawing.Drawing2D.GraphicsPath
        Try
            Dim graphicsPath As New System.Drawing.Drawing2D.GraphicsPath
            graphicsPath.AddLine(0, 0, b.Width - e \ 2, 0) '画上边直线
            graphicsPath.AddArc(New Rectangle(b.Width - e - 1, 0, e, e), -90, 90) '1/4圆
            graphicsPath.AddLine(b.Width - 1, e \ 2, b.Width - 1, b.Height - 1) '右边的直线
            graphicsPath.AddLine(b.Width - 1, b.Height - 1, e \ 2, b.Height - 1) '绘制下直线
            graphicsPath.AddArc(New Rectangle(0, b.Height - e - 1, e, e), 90, 90) '1/4圆
            graphicsPath.AddLine(0, b.Height - e \ 2 - 1, 0, 0) '绘制左边的直线
            Return graphicsPath
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Rounds the top-left and bottom-right corners. The left edge finishes at y = e \ 2, which is
    ''' where the first arc begins.
    ''' </summary>
    Private Shared Function CreateTopLeftAndBottomRightRoundedPath(ByVal b As Size, ByVal e As Integer) As System.Drawing.Drawing2D.GraphicsPath
        Try
            Dim graphicsPath As New System.Drawing.Drawing2D.GraphicsPath
            graphicsPath.AddArc(New Rectangle(0, 0, e, e), 180, 90) '1/4圆
            graphicsPath.AddLine(e \ 2, 0, b.Width - 1, 0) '上边的直线
            graphicsPath.AddLine(b.Width - 1, 0, b.Width - 1, b.Height - e \ 2) '右边的直线
            graphicsPath.AddArc(New Rectangle(b.Width - e - 1, b.Height - e - 1, e, e), 0, 90) '1/4圆
            graphicsPath.AddLine(b.Width - (e + (e \ 2) + 1), b.Height - 1, 0, b.Height - 1) '绘制下直线
            graphicsPath.AddLine(0, b.Height - 1, 0, e \ 2) '绘制左边的直线
            Return graphicsPath
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Rounds every corner except the bottom-left. The top and right edges are shortened by e \ 2
    ''' at each rounded end, so with b = 100x40 and e = 20 the right edge runs from y = 10 to y =
    ''' 20.
    ''' </summary>
    Private Shared Function CreateThreeCornerRoundedPath(ByVal b As Size, ByVal e As Integer) As System.Drawing.Drawing2D.GraphicsPath
        Try
            Dim graphicsPath As New System.Drawing.Drawing2D.GraphicsPath
            graphicsPath.AddArc(New Rectangle(0, 0, e, e), 180, 90) '1/4圆
            graphicsPath.AddLine(e \ 2, 0, b.Width - e \ 2, 0) '上边的直线
            graphicsPath.AddArc(New Rectangle(b.Width - e - 1, 0, e, e), -90, 90) '1/4圆
            graphicsPath.AddLine(b.Width - 1, e \ 2, b.Width - 1, b.Height - e \ 2) '右边的直线
            graphicsPath.AddArc(New Rectangle(b.Width - e - 1, b.Height - e - 1, e, e), 0, 90) '1/4圆
            graphicsPath.AddLine(b.Width - (e + (e \ 2) + 1), b.Height - 1, 0, b.Height - 1) '绘制下直线
            graphicsPath.AddLine(0, b.Height - 1, 0, e \ 2) '绘制左边的直线
            Return graphicsPath
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
End Namespace
