' Renders gradient bitmaps with rounded corners: 圆角矩形 rounds the two left corners, and
' CreateOutlinedGradientBadge rounds the two right corners. Each builds a closed GraphicsPath that
' fits the bitmap. It fills the path with a vertical gradient from g at the top to i at the
' bottom, then strokes it with color k at width l. e is the diameter of each corner arc.
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.SqlClient
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Web.Script.Serialization
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports ZENRILIN

Namespace ZENRILIN
Partial Public Class 图形图像

    Private Shared Function 圆角矩形(b As Size, e As Integer, g As Color, i As Color, k As Color, Optional l As Integer = 1) As Bitmap
        ' Any exception, such as the Bitmap constructor rejecting a zero or negative size, is
        ' caught, and a 1x1 bitmap is returned instead.
        Try
            圆角矩形 = New Bitmap(b.Width, b.Height)
            Using m As Graphics = Graphics.FromImage(圆角矩形)

                m.Clip = New Region(New Rectangle(0, 0, b.Width, b.Height))
                m.SmoothingMode = SmoothingMode.HighQuality
                Using n As GraphicsPath = New GraphicsPath
                    ' For b=100x40 and e=10, the path is the arc in (0,0,10,10), then top
                    ' (5,0)-(99,0), right edge to (99,39), bottom back to (5,39), then the arc in
                    ' (0,29,10,10), then left (0,34)-(0,5).
                    n.AddArc(New Rectangle(0, 0, e, e), 180, 90)
                    ' Width-1 and Height-1 put the outline on the last pixel column and row
                    ' instead of outside the bitmap.
                    n.AddLine(New Point(e \ 2, 0), New Point(b.Width - 1, 0))
                    n.AddLine(New Point(b.Width - 1, 0), New Point(b.Width - 1, b.Height - 1))
                    n.AddLine(New Point(b.Width - 1, b.Height - 1), New Point(e \ 2, b.Height - 1))
                    n.AddArc(New Rectangle(0, b.Height - e - 1, e, e), 90, 90)
                    n.AddLine(New Point(0, b.Height - e \ 2 - 1), New Point(0, e \ 2))

                    Using q As LinearGradientBrush = New LinearGradientBrush(New Point(0, 0), New Point(0, b.Height), g, i)
                        m.FillPath(q, n)
                    End Using

                    Using p As Pen = New Pen(k)
                        p.Width = l
                        ' Inset alignment keeps a wide stroke inside the path, so the bitmap edges
                        ' do not clip it.
                        p.Alignment = PenAlignment.Inset
                        m.DrawPath(p, n)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            圆角矩形 = New Bitmap(1, 1)
        End Try
    End Function

    Private Shared Function CreateOutlinedGradientBadge(b As Size, e As Integer, g As Color, i As Color, k As Color, Optional l As Integer = 1) As Bitmap
        Try
            CreateOutlinedGradientBadge = New Bitmap(b.Width, b.Height)
            Using m As Graphics = Graphics.FromImage(CreateOutlinedGradientBadge)
                m.Clip = New Region(New Rectangle(0, 0, b.Width, b.Height))
                m.SmoothingMode = SmoothingMode.HighQuality
                Using n As GraphicsPath = New GraphicsPath

                    n.AddLine(New Point(0, 0), New Point(b.Width - e \ 2, 0))
                    ' The top-right arc sweeps from -90 to 0 degrees and the bottom-right arc from
                    ' 0 to 90, both in e-by-e boxes against the right edge, while the left side
                    ' keeps square corners.
                    n.AddArc(New Rectangle(b.Width - e - 1, 0, e, e), -90, 90)
                    n.AddLine(New Point(b.Width - 1, e \ 2), New Point(b.Width - 1, b.Height - e \ 2))
                    n.AddArc(New Rectangle(b.Width - e - 1, b.Height - e - 1, e, e), 0, 90)
                    n.AddLine(New Point(b.Width - e - e \ 2 - 1, b.Height - 1), New Point(0, b.Height - 1))
                    n.AddLine(New Point(0, b.Height - 1), New Point(0, 0))

                    Using q As LinearGradientBrush = New LinearGradientBrush(New Point(0, 0), New Point(0, b.Height), g, i)
                        m.FillPath(q, n)
                    End Using

                    Using p As Pen = New Pen(k)
                        p.Width = l
                        p.Alignment = PenAlignment.Inset
                        m.DrawPath(p, n)
                    End Using

                End Using
            End Using
        Catch ex As Exception
            CreateOutlinedGradientBadge = New Bitmap(1, 1)
        End Try
    End Function

End Class
End Namespace
