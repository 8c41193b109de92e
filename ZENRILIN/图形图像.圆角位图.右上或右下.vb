' Draws two bitmaps of the given size with one rounded corner: the first rounds the top-right
' corner, the second the bottom-right. Each builds a closed GraphicsPath along the bitmap edge,
' fills it with a vertical gradient from 颜色1 at the top to 颜色2 at the bottom, then strokes it with
' a 颜色3 pen. On any exception the partly built bitmap is disposed and a 1×1 bitmap is returned.
Imports System.Drawing.Drawing2D

Namespace ZENRILIN
Partial Public Class 图形图像
    Private Shared Function 窗体标签背景图1(ByVal 尺寸 As Size, ByVal 边框宽度 As Integer, ByVal 颜色1 As Color, ByVal 颜色2 As Color, ByVal 颜色3 As Color, Optional ByVal 边粗细 As Integer = 1) As Bitmap
Dim MyBitmap As Bitmap = Nothing
Try

MyBitmap = New Bitmap(尺寸.Width, 尺寸.Height)
Dim MyBitmapGraphics As Graphics
MyBitmapGraphics = Graphics.FromImage(MyBitmap)
Using MyBitmapGraphics
MyBitmapGraphics.SetClip(New Region(New Rectangle(0, 0, 尺寸.Width, 尺寸.Height)), CombineMode.Replace)
Dim Mybrush As LinearGradientBrush
MyBitmapGraphics.SmoothingMode = SmoothingMode.HighQuality
Dim mypen As Pen
Using path As New GraphicsPath
' The arc's diameter is 边框宽度. With width 100 and 边框宽度 20, this line ends at x=90, and the arc box
' spans x 79 to 99, sweeping from (89,0) to (99,10), where the right edge continues.
path.AddLine(0, 0, 尺寸.Width - 边框宽度 \ 2, 0)
path.AddArc(New Rectangle(尺寸.Width - 边框宽度 - 1, 0, 边框宽度, 边框宽度), -90, 90)
path.AddLine(尺寸.Width - 1, 边框宽度 \ 2, 尺寸.Width - 1, 尺寸.Height - 1)
path.AddLine(尺寸.Width - 1, 尺寸.Height - 1, 0, 尺寸.Height - 1)
path.AddLine(0, 尺寸.Height - 1, 0, 0)
' The gradient runs top to bottom only, so every row has a single colour.
Mybrush = New LinearGradientBrush(New Point(0, 0), New Point(0, 尺寸.Height), 颜色1, 颜色2)
Using Mybrush
MyBitmapGraphics.FillPath(Mybrush, path)
End Using
mypen = New Pen(颜色3)
Using mypen
mypen.Width = 边粗细
' Inset keeps the stroke inside the path, whose right and bottom edges sit on the last pixel, so
' it is not cut off by the bitmap bounds.
mypen.Alignment = PenAlignment.Inset
MyBitmapGraphics.DrawPath(mypen, path)
End Using
End Using
End Using
Return MyBitmap
Catch ex As Exception
Debug.Print("窗体标签背景图1" & ex.Message)
If MyBitmap IsNot Nothing Then MyBitmap.Dispose()
Return New Bitmap(1, 1)
End Try
End Function
''' <summary>
''' Builds the same shape with the bottom-right corner rounded instead: the arc sweeps 0 to 90
''' degrees from the right side to the bottom edge.
''' </summary>
Private Shared Function CreateGradientBadgeBitmapFallback(ByVal 尺寸 As Size, ByVal 边框宽度 As Integer, ByVal 颜色1 As Color, ByVal 颜色2 As Color, ByVal 颜色3 As Color, Optional ByVal 边粗细 As Integer = 1) As Bitmap
Dim MyBitmap As Bitmap = Nothing
Try

MyBitmap = New Bitmap(尺寸.Width, 尺寸.Height)
Dim MyBitmapGraphics As Graphics
MyBitmapGraphics = Graphics.FromImage(MyBitmap)
Using MyBitmapGraphics
MyBitmapGraphics.SetClip(New Region(New Rectangle(0, 0, 尺寸.Width, 尺寸.Height)), CombineMode.Replace)
Dim Mybrush As LinearGradientBrush
MyBitmapGraphics.SmoothingMode = SmoothingMode.HighQuality
Dim mypen As Pen
Using path As New GraphicsPath
path.AddLine(0, 0, 尺寸.Width - 1, 0)
path.AddLine(尺寸.Width - 1, 0, 尺寸.Width - 1, 尺寸.Height - 边框宽度 \ 2)
path.AddArc(New Rectangle(尺寸.Width - 边框宽度 - 1, 尺寸.Height - 边框宽度 - 1, 边框宽度, 边框宽度), 0, 90)
path.AddLine(尺寸.Width - 边框宽度 - 边框宽度 \ 2 - 1, 尺寸.Height - 1, 0, 尺寸.Height - 1)
path.AddLine(0, 尺寸.Height - 1, 0, 0)
Mybrush = New LinearGradientBrush(New Point(0, 0), New Point(0, 尺寸.Height), 颜色1, 颜色2)
Using Mybrush
MyBitmapGraphics.FillPath(Mybrush, path)
End Using
mypen = New Pen(颜色3)
Using mypen
mypen.Width = 边粗细
mypen.Alignment = PenAlignment.Inset
MyBitmapGraphics.DrawPath(mypen, path)
End Using
End Using
End Using
Return MyBitmap
Catch ex As Exception
Debug.Print("窗体标签背景图2" & ex.Message)
' Disposing here stops the partly drawn bitmap from leaking when the 1×1 fallback replaces it.
If MyBitmap IsNot Nothing Then MyBitmap.Dispose()
Return New Bitmap(1, 1)
End Try
End Function
End Class
End Namespace
