' Both functions draw a bitmap of the given size holding a single rounded-corner shape: a
' straight-edged rectangle whose corner is rounded at the bottom left in the first function and
' the top left in the second. Each builds a path from lines and one arc, fills it with a
' top-to-bottom gradient, then strokes it with an inset border. On any failure, both return a 1x1
' bitmap instead of throwing.
Imports System.Drawing.Drawing2D

Namespace ZENRILIN
Partial Public Class 图形图像

#Region "自定义图标图像创建(私有)"
    Private Shared Function CreateRoundedGradientImage(ByVal 大小 As Size, ByVal 圆角 As Integer, ByVal 填充起始色 As Color, ByVal 填充终止色 As Color, ByVal 边框颜色 As Color, Optional ByVal 边框大小 As Integer = 1) As Bitmap
        Dim 位图 As Bitmap = Nothing
        Try
            位图 = New Bitmap(大小.Width, 大小.Height)
            Using 画布 As Graphics = Graphics.FromImage(位图)
                画布.Clip = New Region(New Rectangle(0, 0, 大小.Width, 大小.Height))
                画布.SmoothingMode = SmoothingMode.HighQuality
                Using 路径 As New GraphicsPath()  '创建新的路径
                    路径.AddLine(New Point(0, 0), New Point(大小.Width - 1, 0))  '添加上方的横线
                    路径.AddLine(New Point(大小.Width - 1, 0), New Point(大小.Width - 1, 大小.Height - 1))  '添加右侧的竖线
                    路径.AddLine(New Point(大小.Width - 1, 大小.Height - 1), New Point(圆角 \ 2, 大小.Height - 1))  '添加下方的横线
                    路径.AddArc(New Rectangle(0, 大小.Height - 圆角 - 1, 圆角, 圆角), 90, 90)  '添加左下角的圆角
                    路径.AddLine(New Point(0, 大小.Height - 圆角 \ 2 - 1), New Point(0, 0))  '添加左侧的竖线
                    ' The gradient spans from y = 0 to the full height, so the start colour sits
                    ' at the top edge and the end colour at the bottom.
                    Using 渐变色笔刷 As New LinearGradientBrush(New Point(0, 0), New Point(0, 大小.Height), 填充起始色, 填充终止色)
                        画布.FillPath(渐变色笔刷, 路径)  '使用上面的填充笔刷填充路径
                    End Using
                    Using 边框画笔 As New Pen(边框颜色)
                        边框画笔.Width = 边框大小
                        边框画笔.Alignment = PenAlignment.Inset
                        画布.DrawPath(边框画笔, 路径)  '使用上面的边框画笔描边路径
                    End Using
                End Using
            End Using
            Return 位图
        Catch ex As Exception
            ' A zero or negative size, for example, ends up here; the partly built bitmap is
            ' released and a 1x1 placeholder is returned.
            If 位图 IsNot Nothing Then 位图.Dispose()
            Return New Bitmap(1, 1)
        End Try
    End Function
    Private Shared Function 自定义之旋图标(ByVal 大小 As Size, ByVal 圆角 As Integer, ByVal 填充起始色 As Color, ByVal 填充终止色 As Color, ByVal 边框颜色 As Color, Optional ByVal 边框大小 As Integer = 1) As Bitmap
        Dim 位图 As Bitmap = Nothing
        Try
            位图 = New Bitmap(大小.Width, 大小.Height)
            Using 画布 As Graphics = Graphics.FromImage(位图)
                画布.Clip = New Region(New Rectangle(0, 0, 大小.Width, 大小.Height))
                画布.SmoothingMode = SmoothingMode.HighQuality
                Using 路径 As New GraphicsPath()
                    路径.AddArc(New Rectangle(0, 0, 圆角, 圆角), 180, 90)  '添加左上角的圆角
                    路径.AddLine(New Point(圆角 \ 2, 0), New Point(大小.Width - 1, 0))  '添加上面的横线
                    路径.AddLine(New Point(大小.Width - 1, 0), New Point(大小.Width - 1, 大小.Height - 1))  '添加右面的竖线
                    路径.AddLine(New Point(大小.Width - 1, 大小.Height - 1), New Point(0, 大小.Height - 1))  '添加下面的横线
                    路径.AddLine(New Point(0, 大小.Height - 圆角 \ 2 - 1), New Point(0, 圆角 \ 2))  '添加左侧的竖线
                    Using 渐变色笔刷 As New LinearGradientBrush(New Point(0, 0), New Point(0, 大小.Height), 填充起始色, 填充终止色)
                        画布.FillPath(渐变色笔刷, 路径)  '使用上面的填充笔刷填充路径
                    End Using
                    Using 边框画笔 As New Pen(边框颜色)
                        边框画笔.Width = 边框大小
                        边框画笔.Alignment = PenAlignment.Inset
                        画布.DrawPath(边框画笔, 路径)   '使用上面的边框画笔描边路径
                    End Using
                End Using
            End Using
            Return 位图
        Catch ex As Exception
            If 位图 IsNot Nothing Then 位图.Dispose()
            Return New Bitmap(1, 1)
        End Try
    End Function
#End Region
End Class
End Namespace
