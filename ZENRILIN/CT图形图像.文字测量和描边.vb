' Measures the pixel size of text and draws text with a second-colour halo behind it, using GDI+.
' The measuring functions take one character range covering the whole string, round its bounds up
' and return their right and bottom edges, so any offset from the origin counts toward the size;
' any exception gives a 1x1 size. The drawing subs save the Graphics state and widen the clip by
' four pixels on each side. They then stamp the text at each offset in NeighborOffsets in the halo
' colour, draw it once more in the main colour, and restore the state.
Imports System.Drawing.Drawing2D
Namespace ZENRILIN
    Partial Friend Class CT图形图像

        Friend Shared Function MeasureTextSize(b As Object, e As Object, Optional g As Integer = Integer.MaxValue) As Size
            Try
                Dim h As New Size(0, 0)
                Using j As StringFormat = New StringFormat
                    ' MeasureTrailingSpaces makes trailing spaces add to the width, and NoClip
                    ' keeps text outside the layout rectangle measurable.
                    j.FormatFlags = StringFormatFlags.NoClip Or StringFormatFlags.FitBlackBox Or StringFormatFlags.MeasureTrailingSpaces
                    ' One range spanning the whole string, so the result has at most one region; a
                    ' Nothing string throws on Length and ends in the 1x1 fallback.
                    j.SetMeasurableCharacterRanges({New CharacterRange(0, CType(b, String).Length)})
                    Using i As New Bitmap(1, 1)
                        Using k As Graphics = Graphics.FromImage(i)
                            k.Clip = New Region(New Rectangle(0, 0, 1, 1))
                            ' The layout width g makes text wrap, and the Integer.MaxValue height
                            ' never limits it, so with the default width the text only breaks at
                            ' explicit line breaks.
                            Dim o As Region() = k.MeasureCharacterRanges(CType(b, String), CType(e, Font), New RectangleF(0, 0, g, Integer.MaxValue), j)
                            If o.Length = 0 Then Return h
                            ' Ceiling rounds each field up, e.g. bounds (2.3, 1.5, 40.2, 12.1)
                            ' become (3, 2, 41, 13), giving Size(44, 15) from Right and Bottom.
                            Dim l As Rectangle = Rectangle.Ceiling(o(0).GetBounds(k))
                            h = New Size(l.Right, l.Bottom)
                        End Using
                    End Using
                End Using
                Return h
            Catch ex As Exception
                Return New Size(1, 1)
            End Try
        End Function

        ''' <summary>
        ''' Same measurement as MeasureTextSize but on the caller's Graphics, so its DPI and
        ''' transform apply; the caller keeps ownership of it.
        ''' </summary>
        Friend Shared Function MeasureTextWithGraphics(b As Object, e As Object, g As Object, Optional i As Integer = Integer.MaxValue) As Size
            Try
                Dim j As New Size(0, 0)
                Using n As StringFormat = New StringFormat
                    n.FormatFlags = StringFormatFlags.NoClip Or StringFormatFlags.FitBlackBox Or StringFormatFlags.MeasureTrailingSpaces
                    n.SetMeasurableCharacterRanges({New CharacterRange(0, CType(e, String).Length)})
                    Dim r As Region() = DirectCast(b, Graphics).MeasureCharacterRanges(CType(e, String), CType(g, Font), New RectangleF(0, 0, i, Integer.MaxValue), n)
                    If r.Length = 0 Then Return j
                    Dim o As Rectangle = Rectangle.Ceiling(r(0).GetBounds(DirectCast(b, Graphics)))
                    j = New Size(o.Right, o.Bottom)
                End Using
                Return j
            Catch ex As Exception
                Return New Size(1, 1)
            End Try
        End Function

        ''' <summary>
        ''' Measures by drawing through 彩色文字图像 with line spacing i and character spacing k, inside
        ''' width g on a throwaway 1x1 bitmap.
        ''' </summary>
        Friend Shared Function MeasureColoredText(b As Object, e As Object, Optional g As Integer = Integer.MaxValue, Optional i As Integer = 2, Optional k As Integer = 0) As Size
            Try
                Dim l As New Size(0, 0)
                Using m As New Bitmap(1, 1)
                    Using n As Graphics = Graphics.FromImage(m)
                        Dim y As New 彩色文字图像
                        y.字体 = CType(e, Font)
                        y.字符行距 = i
                        y.字符间距 = k
                        ' The result is read from y.上次绘制总尺寸 after drawing, not from the bitmap size.
                        y.绘制到Graphic(n, New Rectangle(0, 0, g, 10), CType(b, String), Color.White, True, False)
                        l = y.上次绘制总尺寸
                    End Using
                End Using
                Return l
            Catch ex As Exception
                Return New Size(1, 1)
            End Try
        End Function

        ''' <summary>
        ''' Uses the caller's StringFormat m for alignment, whereas DrawOutlinedText always uses a
        ''' default StringFormat.
        ''' </summary>
        Friend Shared Sub DrawShadowedText(b As Object, e As Object, g As Object, i As Rectangle, k As Color, l As Color, m As Object)
            Try
                Dim n As GraphicsState = DirectCast(b, Graphics).Save
                ' The four-pixel margin caps how far halo copies can reach; offsets beyond it are
                ' clipped.
                DirectCast(b, Graphics).Clip = New Region(New Rectangle(i.X - 4, i.Y - 4, i.Width + 8, i.Height + 8))
                For Each r As Point In NeighborOffsets
                    DirectCast(b, Graphics).DrawString(CType(e, String), CType(g, Font), New SolidBrush(l), New Rectangle(i.X + r.X, i.Y + r.Y, i.Width, i.Height), CType(m, StringFormat))
                Next
                ' Drawn last so the main colour covers the halo copies beneath it.
                DirectCast(b, Graphics).DrawString(CType(e, String), CType(g, Font), New SolidBrush(k), i, CType(m, StringFormat))
                ' Restoring puts back the caller's clip replaced above.
                DirectCast(b, Graphics).Restore(n)
            Catch ex As Exception
            End Try
        End Sub

        Friend Shared Sub DrawOutlinedText(b As Object, e As Object, g As Object, i As Rectangle, k As Color, l As Color)
            Try
                Dim m As GraphicsState = DirectCast(b, Graphics).Save
                DirectCast(b, Graphics).Clip = New Region(New Rectangle(i.X - 4, i.Y - 4, i.Width + 8, i.Height + 8))
                Using f As New StringFormat
                    For Each o As Point In NeighborOffsets
                        DirectCast(b, Graphics).DrawString(CType(e, String), CType(g, Font), New SolidBrush(l), New Rectangle(i.X + o.X, i.Y + o.Y, i.Width, i.Height), f)
                    Next
                    DirectCast(b, Graphics).DrawString(CType(e, String), CType(g, Font), New SolidBrush(k), i, f)
                End Using
                DirectCast(b, Graphics).Restore(m)
            Catch ex As Exception
            End Try
        End Sub
    End Class
End Namespace
