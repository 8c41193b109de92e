' Stretches an image to a target size in nine-slice fashion: the four corners are copied at their
' original pixel size, the edge strips stretch along one axis, and the center stretches along
' both. A null source yields a 1x1 bitmap, while any exception during drawing releases the partial
' bitmap and returns Nothing. The square resize passes one size as both dimensions to a separate
' scaling helper.
Imports System.Drawing.Drawing2D

Namespace ZENRILIN
Partial Class CT图形图像

    ''' <summary>
    ''' 按九宫格方式将图片拉伸到指定大小
    ''' </summary>
    ''' <param name="b">位图</param>
    ''' <param name="e">目标大小</param>
    ''' <param name="g">四边保留的边距</param>
    ''' <returns></returns>
    Friend Shared Function DrawNineSlice(ByVal b As Object, ByVal e As Size, ByVal g As Object) As Bitmap
        Dim c As Bitmap
        ' Held apart from c so the Catch block can dispose a half-drawn bitmap.
        Dim tmp As Bitmap = Nothing
        Try
            If (b Is Nothing) Then
                ' Null input gives a 1x1 bitmap rather than Nothing, so only a failure returns
                ' Nothing.
                c = New Bitmap(1, 1)
            Else
                ' b and g are typed Object, so Width, Height, Left, Top, Right and Bottom resolve
                ' by late binding at run time, and a missing member throws into the Catch.
                tmp = New Bitmap(e.Width, e.Height)
                Using k As Graphics = Graphics.FromImage(tmp)
                    k.Clip = New Region(New Rectangle(0, 0, e.Width, e.Height))
                    k.SmoothingMode = SmoothingMode.HighQuality
                    ' Source and destination rectangles are identical, so the top-left corner is
                    ' copied 1:1.
                    k.DrawImage(CType(b, Image), New Rectangle(0, 0, g.Left, g.Top), New Rectangle(0, 0, g.Left, g.Top), GraphicsUnit.Pixel)
                    ' Edges stretch along one axis only. For a 100-wide target with 10-px margins,
                    ' the middle strip starts at x=10 and is 80 wide, and the right column starts
                    ' at x=90.
                    k.DrawImage(CType(b, Image), New Rectangle(g.Left, 0, e.Width - g.Left - g.Right, g.Top), New Rectangle(g.Left, 0, b.Width - g.Left - g.Right, g.Top), GraphicsUnit.Pixel)
                    k.DrawImage(CType(b, Image), New Rectangle(e.Width - g.Right, 0, g.Right, g.Top), New Rectangle(b.Width - g.Right, 0, g.Right, g.Top), GraphicsUnit.Pixel)
                    k.DrawImage(CType(b, Image), New Rectangle(0, g.Top, g.Left, e.Height - g.Top - g.Bottom), New Rectangle(0, g.Top, g.Left, b.Height - g.Top - g.Bottom), GraphicsUnit.Pixel)
                    ' The center stretches both ways: for a 100x60 target with 10-px margins it
                    ' fills 80x40 at (10,10).
                    k.DrawImage(CType(b, Image), New Rectangle(g.Left, g.Top, e.Width - g.Left - g.Right, e.Height - g.Top - g.Bottom), New Rectangle(g.Left, g.Top, b.Width - g.Left - g.Right, b.Height - g.Top - g.Bottom), GraphicsUnit.Pixel)
                    k.DrawImage(CType(b, Image), New Rectangle(e.Width - g.Right, g.Top, g.Right, e.Height - g.Top - g.Bottom), New Rectangle(b.Width - g.Right, g.Top, g.Right, b.Height - g.Top - g.Bottom), GraphicsUnit.Pixel)
                    ' The bottom row mirrors the top, anchored at e.Height - g.Bottom in the
                    ' target and b.Height - g.Bottom in the source.
                    k.DrawImage(CType(b, Image), New Rectangle(0, e.Height - g.Bottom, g.Left, g.Bottom), New Rectangle(0, b.Height - g.Bottom, g.Left, g.Bottom), GraphicsUnit.Pixel)
                    k.DrawImage(CType(b, Image), New Rectangle(g.Left, e.Height - g.Bottom, e.Width - g.Left - g.Right, g.Bottom), New Rectangle(g.Left, b.Height - g.Bottom, b.Width - g.Left - g.Right, g.Bottom), GraphicsUnit.Pixel)
                    k.DrawImage(CType(b, Image), New Rectangle(e.Width - g.Right, e.Height - g.Bottom, g.Right, g.Bottom), New Rectangle(b.Width - g.Right, b.Height - g.Bottom, g.Right, g.Bottom), GraphicsUnit.Pixel)
                End Using
                c = tmp
            End If
        Catch ex As Exception
            ' Disposing here keeps a failed call from leaking the bitmap's GDI resources.
            If tmp IsNot Nothing Then tmp.Dispose()
            c = Nothing
        End Try
        Return c
    End Function

    Friend Shared Function ResizeToSquare(ByVal b As Object, ByVal e As Integer) As Bitmap
        ' e is used for both width and height.
        Return 图形图像.获取缩放指定范围的居中图像(CType(b, Bitmap), e, e)
    End Function

End Class
End Namespace
