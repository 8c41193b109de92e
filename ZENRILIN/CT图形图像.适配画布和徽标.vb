' Produces new bitmaps for display: one centers an image on a canvas of a given size and shrinks
' it, keeping its aspect ratio, when either side is too large; the other draws a filled, outlined
' rounded rectangle. Both dispose their Graphics and return a 1x1 bitmap if anything throws.
Imports System.Drawing.Drawing2D

Namespace ZENRILIN
    Partial Friend Class CT图形图像
        Friend Shared Function FitImageToCanvas(b As Object, e As Integer, g As Integer) As Bitmap
            Try
                ' The image is read late-bound, so its Width and Height come from whatever object
                ' is passed, and it is cast to Image only at draw time.
                If CInt(b.Width) > e OrElse CInt(b.Height) > g Then
                    Dim canvas As Bitmap = New Bitmap(e, g)
                    Dim gfx As Graphics = Graphics.FromImage(canvas)

                    Try
                        gfx.Clip = New Region(New Rectangle(0, 0, e, g))

                        Dim scale As Double = 1
                        ' When both sides overflow, the scale comes from the tighter ratio. For
                        ' example, 400x200 into 100x100 gives scale 0.25, drawn at 100x50 with
                        ' offsetY 25.
                        If CInt(b.Width) > e AndAlso CInt(b.Height) > g Then
                            scale = Math.Min(e / CInt(b.Width), g / CInt(b.Height))
                        ElseIf CInt(b.Width) > e AndAlso CInt(b.Height) <= g Then
                            ' Only the width overflows here. For example, 300x50 into 100x100
                            ' gives scale 1/3, drawn at 100x17 with offsetY 42.
                            scale = e / CInt(b.Width)
                        ElseIf CInt(b.Width) <= e AndAlso CInt(b.Height) > g Then
                            scale = g / CInt(b.Height)
                        End If

                        ' CInt rounds half to even, so the drawn size can differ from the exact
                        ' scaled size by up to one pixel.
                        Dim drawWidth As Integer = CInt(CInt(b.Width) * scale)
                        Dim drawHeight As Integer = CInt(CInt(b.Height) * scale)
                        ' The `/` operator divides as Double, so an odd leftover such as 83 gives
                        ' 41.5, and CInt then rounds it to the even 42.
                        Dim offsetX As Integer = CInt((e - drawWidth) / 2)
                        Dim offsetY As Integer = CInt((g - drawHeight) / 2)

                        gfx.DrawImage(CType(b, Image), New Rectangle(offsetX, offsetY, drawWidth, drawHeight), New Rectangle(0, 0, CInt(b.Width), CInt(b.Height)), GraphicsUnit.Pixel)
                    Finally
                        If gfx IsNot Nothing Then gfx.Dispose()
                    End Try

                    Return canvas
                Else
                    Dim centered As Bitmap = New Bitmap(e, g)
                    Dim centeredGfx As Graphics = Graphics.FromImage(centered)

                    Try
                        centeredGfx.Clip = New Region(New Rectangle(0, 0, e, g))

                        Dim offsetX, offsetY As Integer
                        ' This branch runs only when both sides fit, so both offsets are zero or
                        ' positive and the image keeps its natural size.
                        offsetX = CInt((e - CInt(b.Width)) / 2)
                        offsetY = CInt((g - CInt(b.Height)) / 2)

                        centeredGfx.DrawImage(CType(b, Image), New Rectangle(offsetX, offsetY, CInt(b.Width), CInt(b.Height)), New Rectangle(0, 0, CInt(b.Width), CInt(b.Height)), GraphicsUnit.Pixel)
                    Finally
                        If centeredGfx IsNot Nothing Then centeredGfx.Dispose()
                    End Try

                    Return centered
                End If

            Catch ex As Exception
                ' Any failure, such as a zero canvas size or an object without Width, gives a 1x1
                ' bitmap, so callers cannot tell it from a real result.
                Return New Bitmap(1, 1)
            End Try
        End Function

        ''' <summary>
        ''' Each corner arc uses an e x e rectangle, so e is the corner diameter. g fills the shape
        ''' and i outlines it.
        ''' </summary>
        Friend Shared Function CreateBadgeBitmap(b As Size, e As Integer, g As Color, i As Color) As Bitmap
            Try
                Dim badge As New Bitmap(b.Width, b.Height)
                Dim gfx As Graphics = Graphics.FromImage(badge)

                Try
                    gfx.SmoothingMode = SmoothingMode.HighQuality

                    gfx.Clip = New Region(New Rectangle(0, 0, b.Width, b.Height))

                    Dim path As New GraphicsPath()
                    Try
                        ' The shape is traced clockwise from the top-left corner. The right and
                        ' bottom edges sit one pixel inside the bitmap so the outline stays
                        ' visible.
                        path.AddArc(New Rectangle(0, 0, e, e), 180, 90)
                        path.AddLine(New Point(e \ 2, 0), New Point(b.Width - e \ 2, 0))
                        path.AddArc(New Rectangle(b.Width - e - 1, 0, e, e), -90, 90)
                        path.AddLine(New Point(b.Width - 1, e \ 2), New Point(b.Width - 1, b.Height - e \ 2))
                        path.AddArc(New Rectangle(b.Width - e - 1, b.Height - e - 1, e, e), 0, 90)
                        ' No bottom line is added. GraphicsPath joins this arc to the end of the
                        ' previous one with a straight segment.
                        path.AddArc(New Rectangle(0, b.Height - e - 1, e, e), 90, 90)
                        path.AddLine(New Point(0, b.Height - e \ 2 - 1), New Point(0, e \ 2))

                        ' The fill is drawn first so the outline is painted over its edge.
                        Using fillBrush As New SolidBrush(g)
                            gfx.FillPath(fillBrush, path)
                        End Using

                        Using outlinePen As New Pen(i)
                            gfx.DrawPath(outlinePen, path)
                        End Using

                    Finally
                        If path IsNot Nothing Then path.Dispose()
                    End Try

                Finally
                    If gfx IsNot Nothing Then gfx.Dispose()
                End Try

                Return badge

            Catch ex As Exception
                Return New Bitmap(1, 1)
            End Try
        End Function
    End Class
End Namespace
