' Builds gradient-filled, outlined bitmaps shaped as rounded rectangles with one bottom corner
' left square: the first function squares the bottom-left corner, the second the bottom-right.
' Both create a bitmap of the requested size, trace a closed clockwise outline from arcs and
' lines, fill it with a top-to-bottom linear gradient, then stroke it with a pen. Parameter e is
' the corner arc diameter, g and i are the gradient's top and bottom colours, k is the border
' colour and l is the border width. If any step throws, a 1x1 bitmap is returned in place of the
' image.
Imports System.Drawing.Drawing2D

Namespace ZENRILIN
Partial Friend Class CT图形图像

#Region "HeadImage"

    '圆角渐变位图(左下角为直角)
    Private Shared Function CreateRoundedGradientBitmap2(ByVal b As Size, ByVal e As Int32, ByVal g As Color, ByVal i As Color, ByVal k As Color, Optional ByVal l As Integer = 1) As Bitmap
        Try
            ' The bitmap is handed to the caller, who owns it; the Graphics drawn on it is
            ' disposed in the Finally below.
            Dim reg As New Bitmap(b.Width, b.Height)
            Dim efg As Graphics = Graphics.FromImage(reg)
            Try
                Using clipReg As New Region(New Rectangle(0, 0, b.Width, b.Height))
                    efg.Clip = clipReg
                End Using
                efg.SmoothingMode = (SmoothingMode.HighQuality)

                Dim e1 As New Drawing2D.GraphicsPath
                Try
                    ' With a size of 100x40 and e of 10, this arc sits in the square (0,0)-(10,10)
                    ' and the top line then runs from (5,0) to (95,0).
                    e1.AddArc(New Rectangle(0, 0, e, e), 180, 90)
                    e1.AddLine(New Point(e \ 2, 0), New Point(b.Width - e \ 2, 0))
                    ' The x of Width - e - 1 puts the arc's right edge on the last pixel column;
                    ' with width 100 and e 10 the square starts at 89 and reaches 99.
                    e1.AddArc(New Rectangle(b.Width - e - 1, 0, e, e), -90, 90)
                    e1.AddLine(New Point(b.Width - 1, e \ 2), New Point(b.Width - 1, b.Height - e \ 2))
                    e1.AddArc(New Rectangle(b.Width - e - 1, b.Height - e - 1, e, e), 0, 90)
                    e1.AddLine(New Point(b.Width - e - e \ 2 - 1, b.Height - 1), New Point(0, b.Height - 1))
                    ' The left edge runs straight up from the corner point (0, Height-1), with no
                    ' arc, which leaves the bottom-left corner square.
                    e1.AddLine(New Point(0, b.Height - 1), New Point(0, e \ 2))

                    ' The gradient runs vertically from g at y=0 to i at y=Height, so each row has
                    ' one colour.
                    Dim bsh As LinearGradientBrush = New LinearGradientBrush(New Point(0, 0), New Point(0, b.Height), g, i)
                    Try
                        ' Filling before stroking lets the border be painted over the edge of the
                        ' fill.
                        efg.FillPath(bsh, e1)
                    Finally
                        If bsh IsNot Nothing Then
                            bsh.Dispose()
                        End If
                    End Try

                    Dim penPage As Pen = New Pen(k)
                    Try
                        penPage.Width = l
                        ' Inset keeps the stroke inside the path, so a wide border is not cut off
                        ' at the bitmap edges.
                        penPage.Alignment = Drawing2D.PenAlignment.Inset
                        efg.DrawPath(penPage, e1)
                    Finally
                        If penPage IsNot Nothing Then
                            penPage.Dispose()
                        End If
                    End Try
                Finally
                    If e1 IsNot Nothing Then
                        e1.Dispose()
                    End If
                End Try
            Finally
                If efg IsNot Nothing Then
                    efg.Dispose()
                End If
            End Try
            Return reg
        Catch fg As Exception
            ' For example, a zero width makes the Bitmap constructor throw, and the caller
            ' receives this 1x1 placeholder.
            Return New Bitmap(1, 1)
        End Try
    End Function

    '圆角渐变位图(右下角为直角)
    Private Shared Function CreateOutlinedGradientBitmap(ByVal b As Size, ByVal e As Int32, ByVal g As Color, ByVal i As Color, ByVal k As Color, Optional ByVal l As Integer = 1) As Bitmap
        Try
            Dim reg As New Bitmap(b.Width, b.Height)
            Dim efg As Graphics = Graphics.FromImage(reg)
            Try
                efg.Clip = New Region(New Rectangle(0, 0, b.Width, b.Height))
                efg.SmoothingMode = SmoothingMode.HighQuality

                Dim e1 As New Drawing2D.GraphicsPath
                Try
                    e1.AddArc(New Rectangle(0, 0, e, e), 180, 90)
                    e1.AddLine(New Point(e \ 2, 0), New Point(b.Width - e \ 2, 0))
                    e1.AddArc(New Rectangle(b.Width - e - 1, 0, e, e), -90, 90)
                    e1.AddLine(New Point(b.Width - 1, e \ 2), New Point(b.Width - 1, b.Height - 1))
                    ' The right edge runs straight down to (Width-1, Height-1) before the bottom
                    ' edge turns back, leaving the bottom-right corner square.
                    e1.AddLine(New Point(b.Width - 1, b.Height - 1), New Point(e \ 2, b.Height - 1))
                    ' This arc starts at 90 degrees and sweeps 90 more, rounding the bottom-left
                    ' corner within the square at the bitmap's lower-left.
                    e1.AddArc(New Rectangle(0, b.Height - e - 1, e, e), 90, 90)
                    e1.AddLine(New Point(0, b.Height - e \ 2 - 1), New Point(0, e \ 2))

                    Dim bsh As LinearGradientBrush = New LinearGradientBrush(New Point(0, 0), New Point(0, b.Height), g, i)
                    Try
                        efg.FillPath(bsh, e1)
                    Finally
                        If bsh IsNot Nothing Then
                            bsh.Dispose()
                        End If
                    End Try

                    Dim penPage As Pen = New Pen(k)
                    Try
                        penPage.Width = l
                        penPage.Alignment = Drawing2D.PenAlignment.Inset
                        efg.DrawPath(penPage, e1)
                    Finally
                        If penPage IsNot Nothing Then
                            penPage.Dispose()
                        End If
                    End Try
                Finally
                    If e1 IsNot Nothing Then
                        e1.Dispose()
                    End If
                End Try
            Finally
                If efg IsNot Nothing Then
                    efg.Dispose()
                End If
            End Try
            Return reg
        Catch fg As Exception
            ' This is the same 1x1 fallback as the first function.
            Return New Bitmap(1, 1)
        End Try
    End Function
#End Region

End Class
End Namespace
